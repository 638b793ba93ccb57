Imports HIT.Contract

''' <summary>
''' The pop-up list at a clicked element of the plan: it offers the element's alternatives
''' (ElementList) by type, and the one chosen becomes the element of that place.
''' </summary>
Public Class frmEditValue
    Inherits Form

    Private ReadOnly m_list As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Private m_element As ISelectableHitElement

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Controls.Add(m_list)
        AddHandler m_list.Click, AddressOf List_Click
        AddHandler Deactivate, Sub() Close()
    End Sub

    ''' <summary>Shows the alternatives of element at location (screen coordinates) in front of owner.</summary>
    Public Sub Display(owner As Control, location As Point, element As ISelectableHitElement)
        m_element = element
        m_list.Items.AddRange(element.ElementList.Select(Function(e) e.Type).ToArray())
        m_list.SelectedIndex = element.ElementList.IndexOf(element.Element)
        Me.Location = location
        Size = New Size(160, System.Math.Min(20, m_list.Items.Count + 1) * m_list.ItemHeight)
        Show(owner.FindForm())
    End Sub

    Private Sub List_Click(sender As Object, e As EventArgs)
        If m_list.SelectedIndex >= 0 Then m_element.Element = m_element.ElementList(m_list.SelectedIndex)
        Close()
    End Sub
End Class
