''' <summary>
''' Marks a geometry case type for HITGeometryCase: Indicate decides whether the type is listed, and
''' Range sets its position in ascending order.
''' </summary>
Public Class HitGeometryCaseAttribute
    Inherits Attribute

    Private mIndicate As Boolean
    ReadOnly Property Indicate As Boolean
        Get
            Return mIndicate
        End Get
    End Property

    Private mRange As Byte
    ReadOnly Property Range As Byte
        Get
            Return mRange
        End Get
    End Property

    Public Sub New(indicate As Boolean, range As Byte)
        mIndicate = indicate

        mRange = range

    End Sub

End Class
