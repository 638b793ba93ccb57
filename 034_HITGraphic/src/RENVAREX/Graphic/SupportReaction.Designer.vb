Imports HIT.Graphic
Namespace Global.RENVAREX.Graphic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupportReaction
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SupportReaction))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.fzRadioButton = New System.Windows.Forms.RadioButton()
        Me.MRadioButton = New System.Windows.Forms.RadioButton()
        Me.VzRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TrapezoidalLoadRadioButton = New System.Windows.Forms.RadioButton()
        Me.LineLoadRadioButton = New System.Windows.Forms.RadioButton()
        Me.NodeLoadRadioButton = New System.Windows.Forms.RadioButton()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.MaxRadioButton = New System.Windows.Forms.RadioButton()
        Me.MinRadioButton = New System.Windows.Forms.RadioButton()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.MinMaxGroupBox = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.MinMaxGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.fzRadioButton)
        Me.GroupBox1.Controls.Add(Me.MRadioButton)
        Me.GroupBox1.Controls.Add(Me.VzRadioButton)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'fzRadioButton
        '
        resources.ApplyResources(Me.fzRadioButton, "fzRadioButton")
        Me.fzRadioButton.Name = "fzRadioButton"
        Me.fzRadioButton.TabStop = True
        Me.fzRadioButton.UseVisualStyleBackColor = True
        '
        'MRadioButton
        '
        resources.ApplyResources(Me.MRadioButton, "MRadioButton")
        Me.MRadioButton.Name = "MRadioButton"
        Me.MRadioButton.TabStop = True
        Me.MRadioButton.UseVisualStyleBackColor = True
        '
        'VzRadioButton
        '
        resources.ApplyResources(Me.VzRadioButton, "VzRadioButton")
        Me.VzRadioButton.Name = "VzRadioButton"
        Me.VzRadioButton.TabStop = True
        Me.VzRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TrapezoidalLoadRadioButton)
        Me.GroupBox2.Controls.Add(Me.LineLoadRadioButton)
        Me.GroupBox2.Controls.Add(Me.NodeLoadRadioButton)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'TrapezoidalLoadRadioButton
        '
        resources.ApplyResources(Me.TrapezoidalLoadRadioButton, "TrapezoidalLoadRadioButton")
        Me.TrapezoidalLoadRadioButton.Name = "TrapezoidalLoadRadioButton"
        Me.TrapezoidalLoadRadioButton.TabStop = True
        Me.TrapezoidalLoadRadioButton.UseVisualStyleBackColor = True
        '
        'LineLoadRadioButton
        '
        resources.ApplyResources(Me.LineLoadRadioButton, "LineLoadRadioButton")
        Me.LineLoadRadioButton.Name = "LineLoadRadioButton"
        Me.LineLoadRadioButton.TabStop = True
        Me.LineLoadRadioButton.UseVisualStyleBackColor = True
        '
        'NodeLoadRadioButton
        '
        resources.ApplyResources(Me.NodeLoadRadioButton, "NodeLoadRadioButton")
        Me.NodeLoadRadioButton.Name = "NodeLoadRadioButton"
        Me.NodeLoadRadioButton.TabStop = True
        Me.NodeLoadRadioButton.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        resources.ApplyResources(Me.ListBox1, "ListBox1")
        Me.ListBox1.Name = "ListBox1"
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        resources.ApplyResources(Me.ListBox2, "ListBox2")
        Me.ListBox2.Name = "ListBox2"
        '
        'MaxRadioButton
        '
        resources.ApplyResources(Me.MaxRadioButton, "MaxRadioButton")
        Me.MaxRadioButton.Name = "MaxRadioButton"
        Me.MaxRadioButton.TabStop = True
        Me.MaxRadioButton.UseVisualStyleBackColor = True
        '
        'MinRadioButton
        '
        resources.ApplyResources(Me.MinRadioButton, "MinRadioButton")
        Me.MinRadioButton.Name = "MinRadioButton"
        Me.MinRadioButton.TabStop = True
        Me.MinRadioButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CloseButton, "CloseButton")
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'MinMaxGroupBox
        '
        Me.MinMaxGroupBox.Controls.Add(Me.MaxRadioButton)
        Me.MinMaxGroupBox.Controls.Add(Me.MinRadioButton)
        resources.ApplyResources(Me.MinMaxGroupBox, "MinMaxGroupBox")
        Me.MinMaxGroupBox.Name = "MinMaxGroupBox"
        Me.MinMaxGroupBox.TabStop = False
        '
        'SupportReaction
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.Controls.Add(Me.MinMaxGroupBox)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "SupportReaction"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.MinMaxGroupBox.ResumeLayout(False)
        Me.MinMaxGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents fzRadioButton As RadioButton
    Friend WithEvents MRadioButton As RadioButton
    Friend WithEvents VzRadioButton As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents TrapezoidalLoadRadioButton As RadioButton
    Friend WithEvents LineLoadRadioButton As RadioButton
    Friend WithEvents NodeLoadRadioButton As RadioButton
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents ListBox2 As ListBox
    Friend WithEvents MaxRadioButton As RadioButton
    Friend WithEvents MinRadioButton As RadioButton
    Friend WithEvents CloseButton As Button
    Friend WithEvents MinMaxGroupBox As GroupBox
End Class
End Namespace
