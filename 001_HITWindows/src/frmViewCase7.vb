''' <summary>
''' Form whose constructor only runs designer-generated component initialization.
''' </summary>
Public Class frmViewCase7
    Sub New()
        InitializeComponent()
    End Sub
End Class
