' Geometry case whose ID is the key "Case5" and whose ToString gives the display label "5".
Imports SellaVia


<HitGeometryCase(True, 6)>
Public Class GeometryCase5
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case5"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "5"
    End Function

End Class
