' Attribute that carries an integer range and two strings for geometry cases and design codes, set
' once in the constructor and read back through read-only properties.
Imports SellaVia.Contracts
Imports SellaVia.Foundation.Attributes

Public Class HitSelectionAttribute
    Inherits Attribute

    Public ReadOnly Property Range As Integer
        Get
            Return mRange
        End Get
    End Property
    Private mRange As Integer

    Private mGeometryCases As String
    Public ReadOnly Property GeometryCases As String
        Get
            Return mGeometryCases
        End Get
    End Property

    Private mDesignCodes As String
    Public ReadOnly Property DesignCodes As String
        Get
            Return mDesignCodes
        End Get
    End Property

    ''' <summary>
    ''' Values are stored exactly as passed, and the strings are not parsed or checked here.
    ''' </summary>
    Public Sub New(rang As Integer, geometryCases As String, designCodes As String)
        mRange = rang
        mGeometryCases = geometryCases
        mDesignCodes = designCodes
    End Sub
End Class
