<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainInput
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainInput))
        Me.InputPanel = New System.Windows.Forms.Panel()
        Me.ViewsPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'InputPanel
        '
        Me.InputPanel.BackColor = System.Drawing.SystemColors.Control
        Me.InputPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.InputPanel, "InputPanel")
        Me.InputPanel.Name = "InputPanel"
        '
        'ViewsPanel
        '
        resources.ApplyResources(Me.ViewsPanel, "ViewsPanel")
        Me.ViewsPanel.Name = "ViewsPanel"
        '
        'frmMainInput
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ViewsPanel)
        Me.Controls.Add(Me.InputPanel)
        Me.Name = "frmMainInput"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents InputPanel As System.Windows.Forms.Panel
    Friend WithEvents ViewsPanel As System.Windows.Forms.Panel
End Class
