' Geometry case with the key "Case7" and the label "7"; unlike the other cases, the first argument
' of its attribute is False.
Imports SellaVia


<HitGeometryCase(False, 8)>
Public Class GeometryCase7
    Inherits GeometryCase

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "Case7"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "7"
    End Function
End Class
