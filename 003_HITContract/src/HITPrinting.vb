''' <summary>Marks a design-code variant of the result printout: the factory picks the first
''' variant (by ascending Range) whose geometry cases and design codes match.</summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class HitSpecificPrintingAttribute
    Inherits Attribute

    Public ReadOnly Property Range As Integer
    Public ReadOnly Property GeometryCases As String
    Public ReadOnly Property DesignCodes As String

    Public Sub New(range As Integer, geometryCases As String, designCodes As String)
        Me.Range = range
        Me.GeometryCases = geometryCases
        Me.DesignCodes = designCodes
    End Sub
End Class
