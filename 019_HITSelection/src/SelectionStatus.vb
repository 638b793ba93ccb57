''' <summary>
''' Holds an OK flag that starts False and changes only through SetOK.
''' </summary>
<Serializable()>
Public Class SelectionStatus
    Implements Contract.ISelectionStatus

    Public ReadOnly Property OK As Boolean Implements Contract.ISelectionStatus.OK
    Public Sub SetOK(ok As Boolean) Implements Contract.ISelectionStatus.SetOK
        _OK = ok
    End Sub
End Class
