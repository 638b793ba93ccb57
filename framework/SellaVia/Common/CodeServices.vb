Namespace Common

    ''' <summary>
    ''' The three handlers have the EventHandler signature with a plain EventArgs, so the signature
    ''' carries no details of the change.
    ''' </summary>
    Public Delegate Sub DesignCodeChangedHandler(sender As Object, e As EventArgs)
    Public Delegate Sub GeometryCaseChangedHandler(sender As Object, e As EventArgs)
    Public Delegate Sub MeasureUnitChangedHandler(sender As Object, e As EventArgs)

    ''' <summary>
    ''' A design code, like a geometry case, is known by a string ID, which lets it be chosen by
    ''' name through the string setter.
    ''' </summary>
    Public Interface IDesignCode
        ReadOnly Property ID As String
    End Interface

    ''' <summary>The design code the program computes after.</summary>
    Public Interface IDesignCodeService
        Inherits IService
        ReadOnly Property AvailableCodes As List(Of IDesignCode)
        Property Code As IDesignCode
        Sub SetCodeAsString(newCode As String)
        Event DesignCodeChanged As DesignCodeChangedHandler
    End Interface

    Public Interface IGeometryCase
        ReadOnly Property ID As String
    End Interface

    Public Interface IGeometryCaseService
        Inherits IService
        ReadOnly Property AvailableCases As List(Of IGeometryCase)
        Property GeometryCase As IGeometryCase
        Sub SetGeometryCaseAsString(newCase As String)
        Event GeometryCaseChanged As GeometryCaseChangedHandler
    End Interface

    ''' <summary>The service of the measure units the program shows.</summary>
    Public Interface IMeasureUnitService
        Inherits IService
        Event MeasureUnitChanged As MeasureUnitChangedHandler
    End Interface

    ''' <summary>
    ''' Adds formatting of measurement units to the unit service; MeasureUnitChanged and Name come
    ''' from the inherited interfaces.
    ''' </summary>
    Public Interface IMeasurementService
        Inherits IMeasureUnitService
        Function Format(unit As Measurement.MeasurementUnit) As String
    End Interface

End Namespace
