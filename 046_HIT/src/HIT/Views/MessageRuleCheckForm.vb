' Two ObjectListView cell renderers draw rows that hold IValidatingMessage objects.
' MessageTextRenderer draws the row's image, then the message text beside it. IdTextRenderer
' reuses its StringFormat and draws the message ID across the whole cell. Both fill the cell with
' the highlight colour when the row is selected and pick the matching text brush.
Imports BrightIdeasSoftware
Imports SellaVia.Common
Namespace HIT.Views
Public Class MessageTextRenderer
    Inherits BaseRenderer
    ''' <summary>
    ''' Shared with IdTextRenderer: text is centred vertically, starts at the near edge and ends in
    ''' an ellipsis when it is too long.
    ''' </summary>
    Protected fmt As New StringFormat
    Sub New()
        fmt.LineAlignment = StringAlignment.Center
        fmt.Trimming = StringTrimming.EllipsisCharacter
        fmt.Alignment = StringAlignment.Near
    End Sub

    ''' <summary>
    ''' Any editor gets the full cell, with no inset for the image.
    ''' </summary>
    Public Overrides Function GetEditRectangle(g As Graphics, cellBounds As Rectangle, item As OLVListItem, subItemIndex As Integer, preferredSize As Size) As Rectangle
        Return cellBounds
    End Function

    Public Overrides Sub HitTest(hti As OlvListViewHitTestInfo, x As Integer, y As Integer)
    End Sub

    ''' <summary>
    ''' Returns True without drawing anything at row level, so all output comes from RenderSubItem.
    ''' </summary>
    Public Overrides Function RenderItem(e As DrawListViewItemEventArgs, g As Graphics, itemBounds As Rectangle, rowObject As Object) As Boolean
        Return True
    End Function
    Public Overrides Function RenderSubItem(e As DrawListViewSubItemEventArgs, g As Graphics, cellBounds As Rectangle, rowObject As Object) As Boolean
        If (e.ItemState And ListViewItemStates.Selected) = ListViewItemStates.Selected Then
            g.Clear(SystemColors.Highlight)
        Else
            g.Clear(e.Item.BackColor)
        End If
        ' The row must have an ImageList and a valid ImageIndex, or this lookup fails.
        Dim img As Image = e.Item.ImageList.Images(e.Item.ImageIndex)
        g.DrawImage(img, New Rectangle(cellBounds.X + 5, cellBounds.Y, img.Size.Width, img.Size.Height), 0, 0, img.Size.Width, img.Size.Height, GraphicsUnit.Pixel)
        Dim message As HIT.Contract.IValidatingMessage = rowObject
        ' Text starts 5 px after the image. For example, a cell at X=0 that is 200 wide with a 16
        ' px image puts the image at 5–21 and the text at 26, 174 wide.
        Dim rect As New Rectangle(cellBounds.X + img.Width + 10,
                                  cellBounds.Y,
                                  cellBounds.Width - img.Width - 10,
                                       cellBounds.Height)

        If (e.ItemState And ListViewItemStates.Selected) = ListViewItemStates.Selected Then
            g.DrawString(message.Text, e.Item.Font, SystemBrushes.HighlightText, rect, fmt)
        Else
            g.DrawString(message.Text, e.Item.Font, Brushes.Black, rect, fmt)
        End If
        Return True
    End Function

    Public Overrides Function OptionalRender(g As Graphics, r As Rectangle) As Boolean
        Return MyBase.OptionalRender(g, r)
    End Function

End Class
Public Class IdTextRenderer
    Inherits MessageTextRenderer

    Public Overrides Function RenderSubItem(e As DrawListViewSubItemEventArgs, g As Graphics, cellBounds As Rectangle, rowObject As Object) As Boolean
        If (e.ItemState And ListViewItemStates.Selected) = ListViewItemStates.Selected Then
            g.Clear(SystemColors.Highlight)
        Else
            g.Clear(e.Item.BackColor)
        End If
        Dim message As HIT.Contract.IValidatingMessage = rowObject

        ' The zero offsets leave the text area equal to the cell, because no image is drawn here.
        Dim rect As New Rectangle(cellBounds.X + 0,
                                  cellBounds.Y,
                                  cellBounds.Width - 0,
                                       cellBounds.Height)
        If (e.ItemState And ListViewItemStates.Selected) = ListViewItemStates.Selected Then
            g.DrawString(message.ID, e.Item.Font, SystemBrushes.HighlightText, rect, fmt)
        Else
            g.DrawString(message.ID, e.Item.Font, Brushes.Black, rect, fmt)
        End If
        Return True
    End Function
End Class
End Namespace
