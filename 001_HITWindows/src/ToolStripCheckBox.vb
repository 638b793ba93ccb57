Imports System.Windows.Forms.Design

''' <summary>
''' A check box in a tool strip (frmMain's Plus switch): Checked and CheckedChanged of the hosted CheckBox.
''' </summary>
<ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.ToolStrip)>
Public Class ToolStripCheckBox
    Inherits ToolStripControlHost

    Public Event CheckedChanged As EventHandler

    Public Sub New()
        MyBase.New(New CheckBox() With {.BackColor = Color.Transparent})
        AddHandler CheckBoxControl.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(Me, e)
    End Sub

    Public ReadOnly Property CheckBoxControl As CheckBox
        Get
            Return DirectCast(Control, CheckBox)
        End Get
    End Property

    Public Property Checked As Boolean
        Get
            Return CheckBoxControl.Checked
        End Get
        Set(value As Boolean)
            CheckBoxControl.Checked = value
        End Set
    End Property
End Class
