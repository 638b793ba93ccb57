' Geometry case whose ID is the key "Case4" and whose ToString gives the display label "4".
Imports SellaVia


<HitGeometryCase(True, 5)>
Public Class GeometryCase4
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case4"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "4"
    End Function

End Class
