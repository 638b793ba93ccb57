''' <summary>
''' Holds one shared instance of each application command for callers to reuse.
''' </summary>
Public Class ApplicationCommands
    Public Shared CalculationCommand As New Windows.CalculationCommand
    Public Shared ApplyPositionCommand As New Windows.ApplyPositionCommand

End Class
