' Geometry case whose ID is the key "Case6" and whose ToString gives the display label "6".
Imports SellaVia


<HitGeometryCase(True, 7)>
Public Class GeometryCase6
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case6"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "6"
    End Function

End Class
