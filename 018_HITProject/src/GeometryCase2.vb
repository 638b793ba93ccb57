' Geometry case whose ID is the key "Case2" and whose ToString gives the display label "2".
Imports SellaVia


<HitGeometryCase(True, 3)>
Public Class GeometryCase2
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case2"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "2"
    End Function

End Class
