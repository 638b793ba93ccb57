' Geometry case whose ID is the key "Case1_1" and whose ToString gives the display label "1.1".
Imports SellaVia


<HitGeometryCase(True, 1)>
Public Class GeometryCase1_1
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case1_1"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "1.1"
    End Function

End Class
