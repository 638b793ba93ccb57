''' <summary>
''' Tags an IGeoData type for HitGeometryFactory. Range orders it in the factory's list, lower
''' first. GeometryCases and DesignCodes hold the "All", comma-list or "\-" exclusion strings that
''' FillList matches against a case and a code.
''' </summary>
Public Class HitGeometryAttribute
    Inherits Attribute

    Private mRange As Integer
    Private mGeometryCases As String
    Private mDesignCodes As String

    Public ReadOnly Property Range As Integer
        Get
            Return Me.mRange
        End Get
    End Property
    Public ReadOnly Property GeometryCases As String
        Get
            Return Me.mGeometryCases
        End Get
    End Property

    Public ReadOnly Property DesignCodes As String
        Get
            Return Me.mDesignCodes
        End Get
    End Property


    Public Sub New(ByVal rang As Integer, ByVal geometryCases As String, ByVal designCodes As String)
        MyBase.New()
        Me.mRange = rang
        Me.mGeometryCases = geometryCases
        Me.mDesignCodes = designCodes
    End Sub
End Class
