''' <summary>
''' Marks a bearing component class for HitBearingFactory. Range places it in ascending order, and
''' GeometryCases and DesignCodes hold text that FillList tests: "All", a comma list of allowed
''' values, or "\-"-separated values to exclude.
''' </summary>
Public Class HitBearingAttribute
    Inherits System.Attribute

#Region "私有字段"
    Private mRange As Integer
    Private mGeometryCases As String
    Private mDesignCodes As String
#End Region

#Region "属性"
    Public ReadOnly Property Range As Integer
        Get
            Return mRange
        End Get
    End Property

    Public ReadOnly Property GeometryCases As String
        Get
            Return mGeometryCases
        End Get
    End Property

    Public ReadOnly Property DesignCodes As String
        Get
            Return mDesignCodes
        End Get
    End Property
#End Region

#Region "构造"
    Public Sub New(ByVal rang As Integer, ByVal geometryCases As String, designCodes As String)
        mRange = rang
        mGeometryCases = geometryCases
        mDesignCodes = designCodes
    End Sub
#End Region

End Class
