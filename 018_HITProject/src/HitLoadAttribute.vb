''' <summary>
''' Attribute that holds three values set once in the constructor and exposed read-only: an integer
''' Range and two comma-separated text lists, geometry cases and design codes. Load data classes
''' such as LoadsMassVAndVasM are tagged with it.
''' </summary>
Public Class HitLoadAttribute
    Inherits Attribute
    Private mRange As Integer
    Private mGeometryCases As String
    Private mDesignCodes As String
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


    Public Sub New(rang As Integer, geometryCases As String, designCodes As String)
        mRange = rang
        mGeometryCases = geometryCases
        mDesignCodes = designCodes
    End Sub
End Class
