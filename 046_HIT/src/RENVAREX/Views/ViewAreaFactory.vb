' Exposes a single frmMainView, created along with the factory, as the main control that IViewArea
' requires.
Imports HIT.Contract

Namespace RENVAREX.Views
Public Class ViewAreaFactory
    Implements IViewArea

    Private _MainView As New frmMainView
    Public ReadOnly Property MainControl As System.Windows.Forms.Control Implements IViewArea.MainControl
        Get
            Return _MainView
        End Get
    End Property

End Class
End Namespace
