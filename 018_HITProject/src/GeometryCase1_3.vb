' Geometry case whose ID is the key "Case1_3" and whose ToString gives the display label "1.3".
Imports SellaVia


<HitGeometryCase(True, 3)>
Public Class GeometryCase1_3
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case1_3"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "1.3"
    End Function

End Class
