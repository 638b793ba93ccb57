Imports System.Drawing

Namespace Global.System.Windows.Forms

    ''' <summary>A drop-down list whose items show an image of <see cref="ImageList"/> before their text.</summary>
    Public Class ImageCombo
        Inherits ComboBox

        Public Sub New()
            ' Owner drawing at fixed height makes the control call OnDrawItem to paint each item.
            DrawMode = DrawMode.OwnerDrawFixed
        End Sub

        Public Property ImageList As ImageList

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            ' The index is -1 when there is no item to paint; then only the background and focus
            ' are drawn.
            If e.Index >= 0 Then
                Dim item As Object = Items(e.Index)
                Dim x As Integer = e.Bounds.Left
                Dim imageItem = TryCast(item, ImageComboItem)
                ' An image is drawn only for an ImageComboItem with an ImageList and an index
                ' inside it. Any other item shows its text alone at the left edge.
                If imageItem IsNot Nothing AndAlso ImageList IsNot Nothing AndAlso imageItem.ImageIndex >= 0 AndAlso imageItem.ImageIndex < ImageList.Images.Count Then
                    ' The image is centred vertically, and the text then starts 2 px after the
                    ' image width.
                    ImageList.Draw(e.Graphics, x, e.Bounds.Top + (e.Bounds.Height - ImageList.ImageSize.Height) \ 2, imageItem.ImageIndex)
                    x += ImageList.ImageSize.Width + 2
                End If
                ' GetItemText falls back to ToString, which for ImageComboItem is its Text.
                TextRenderer.DrawText(e.Graphics, GetItemText(item), e.Font, New Rectangle(x, e.Bounds.Top, e.Bounds.Right - x, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            End If
            e.DrawFocusRectangle()
            ' The base call raises DrawItem, so handlers attached to the event still run after
            ' this painting.
            MyBase.OnDrawItem(e)
        End Sub

    End Class

    ''' <summary>An entry of <see cref="ImageCombo"/>: its text, the index of its image and the value it stands for.</summary>
    Public Class ImageComboItem

        Public Sub New(text As String, imageIndex As Integer, tag As Object)
            Me.Text = text
            Me.ImageIndex = imageIndex
            Me.Tag = tag
        End Sub

        Public Property Text As String
        Public Property ImageIndex As Integer
        Public Property Tag As Object

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

End Namespace
