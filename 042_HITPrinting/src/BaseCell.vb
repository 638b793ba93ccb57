' Base for table cell contents: Draw fills the cell rectangle with the optional Background brush,
' then strokes each edge flagged in FrameCell with a black pen 0.25 wide.
Imports System.Drawing

Friend MustInherit Class BaseCell : Implements FentaVan.Printing.Table.ICellContent
    Public Property Background As Brush Implements FentaVan.Printing.Table.ICellContent.Background

    Public Property FrameCell As EFrameCell = EFrameCell.none

    Public Overridable Sub Draw(g As Graphics, rect As RectangleF) Implements FentaVan.Printing.Table.ICellContent.Draw

        ' The fill comes before the lines, so the background does not paint over the frame.
        If Me.Background IsNot Nothing Then
            g.FillRectangle(Me.Background, rect)
        End If
        ' FrameCell can hold several edges, and each one is tested with And; left Or top draws two
        ' lines, while none skips creating the pen entirely.
        If Me.FrameCell <> EFrameCell.none Then
            Using p As New Pen(Color.Black, 0.25)
                If (Me.FrameCell And EFrameCell.left) = EFrameCell.left Then
                    g.DrawLine(p, rect.X, rect.Bottom, rect.X, rect.Top)
                End If
                If (Me.FrameCell And EFrameCell.right) = EFrameCell.right Then
                    g.DrawLine(p, rect.Right, rect.Bottom, rect.Right, rect.Top)
                End If
                If (Me.FrameCell And EFrameCell.bottom) = EFrameCell.bottom Then
                    g.DrawLine(p, rect.X, rect.Bottom, rect.Right, rect.Bottom)
                End If
                If (Me.FrameCell And EFrameCell.top) = EFrameCell.top Then
                    g.DrawLine(p, rect.X, rect.Top, rect.Right, rect.Top)
                End If
            End Using
        End If
    End Sub

End Class
