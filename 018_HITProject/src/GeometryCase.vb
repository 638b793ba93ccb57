''' <summary>
''' Abstract geometry case whose text form is the ID supplied by derived classes.
''' </summary>
Public MustInherit Class GeometryCase
    Implements SellaVia.Common.IGeometryCase

    Public MustOverride ReadOnly Property ID As String Implements SellaVia.Common.IGeometryCase.ID

    Public Overrides Function ToString() As String
        Return ID
    End Function
End Class
