''' <summary>
''' Result of the outer-tape span check, with one flag per axis, each false unless that axis was
''' checked and exceeded.
''' </summary>
Public Class DirectionExceeded
    Public Property YDirectionExceeded As Boolean
    Public Property XDirectionExceeded As Boolean
End Class
