''' <summary>
''' Records one detected overlap: its axis and the indices of the two overlapping parts, where
''' BearingPart holds the first part (another tape in tape-to-tape checks).
''' </summary>
Public Class CuttingPoint
    Public Enum EDirection
        X
        Y
    End Enum

    Public Property Direction As EDirection
    Public Property BearingPart As Integer
    Public Property HTPart As Integer
    Public Property TAPart As Integer

End Class
