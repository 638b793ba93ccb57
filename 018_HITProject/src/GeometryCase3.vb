' Geometry case whose ID is the key "Case3" and whose ToString gives the display label "3".
Imports SellaVia


<HitGeometryCase(True, 4)>
Public Class GeometryCase3
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case3"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "3"
    End Function

End Class
