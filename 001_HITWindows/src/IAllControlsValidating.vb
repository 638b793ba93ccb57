' Contract for one handler with the WinForms Validating event signature.
Imports System.ComponentModel

Public Interface IAllControlsValidating
    Sub Validating(sender As Object, e As CancelEventArgs)
End Interface
