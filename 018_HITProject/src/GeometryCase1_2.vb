' Geometry case whose ID is the key "Case1_2" and whose ToString gives the display label "1.2".
Imports SellaVia


<HitGeometryCase(True, 2)>
Public Class GeometryCase1_2
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case1_2"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "1.2"
    End Function

End Class
