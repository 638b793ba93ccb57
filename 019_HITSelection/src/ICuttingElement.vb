' CutOptElement implements ICuttingElement with a length, a direction string, a load factor and an
' element kind. Three subclasses differ only in the kind they report and in starting with a load
' factor of 0.0 instead of the base default of 1.0.
Imports HIT.Contract

Public Class CutOptHT
    Inherits CutOptElement

    Public Sub New(length As Double, direction As String)
        MyBase.new(length, direction)
        ' Runs after the base constructor, replacing the field's 1.0 initial value, so a new HT
        ' component reports LoadFactor 0.0.
        _LoadFactor = 0.0
    End Sub

    Public Overrides ReadOnly Property ElementType As ECuttingElementType
        Get
            Return ECuttingElementType.HTcomponent
        End Get
    End Property

End Class

Public Class CutOptInfills
    Inherits CutOptElement

    Public Sub New(length As Double, direction As String)
        MyBase.new(length, direction)
        ' Same reset as in CutOptHT, giving infills a starting load factor of 0.0.
        _LoadFactor = 0.0
    End Sub

    Public Overrides ReadOnly Property ElementType As ECuttingElementType
        Get
            Return ECuttingElementType.infill
        End Get
    End Property

End Class

Public Class CutOptAirGab
    Inherits CutOptElement

    Public Sub New(length As Double, direction As String)
        MyBase.new(length, direction)
        ' Air gaps also start at a load factor of 0.0.
        _LoadFactor = 0.0
    End Sub

    Public Overrides ReadOnly Property ElementType As ECuttingElementType
        Get
            Return ECuttingElementType.airgap
        End Get
    End Property

End Class

Public Class CutOptElement
    Implements ICuttingElement

    Public Sub New(length As Double, direction As String)
        _Length = length
        ' The direction string is stored as given, without validation.
        Me.Direction = direction
    End Sub

    Private _Length As Double
    Public Property Length As Double Implements ICuttingElement.Length
        Get
            Return _Length
        End Get
        Set(value As Double)
            _Length = value
        End Set
    End Property

    ''' <summary>
    ''' Protected so subclass constructors can change the initial value; a plain CutOptElement keeps
    ''' 1.0 until the setter is used.
    ''' </summary>
    Protected _LoadFactor As Double = 1.0
    Public Property LoadFactor As Double Implements ICuttingElement.LoadFactor
        Get
            Return _LoadFactor
        End Get
        Set(value As Double)
            _LoadFactor = value
        End Set
    End Property

    Public Property Direction As String Implements ICuttingElement.Direction

    ''' <summary>
    ''' Overridable so each subclass reports its own kind; the base class reports CuttingElement.
    ''' </summary>
    Overridable ReadOnly Property ElementType As ECuttingElementType Implements ICuttingElement.ElementType
        Get
            Return ECuttingElementType.CuttingElement
        End Get
    End Property

End Class
