Imports System.Drawing

''' <summary>A table of the printed pages; 042 only creates one (its drawn tables are FentaVan.Printing.Table.Table).</summary>
Public Class Table
End Class

' Declared here, not in FentaVan: Table.Draw writes into a SellaVia.PageFrame, and FentaVan must
' not reference SellaVia.
Namespace Global.FentaVan.Printing.Table

    ''' <summary>What a table cell shows; it draws itself into the cell's rectangle.</summary>
    Public Interface ICellContent
        Property Background As Brush
        Sub Draw(g As Graphics, rect As RectangleF)
    End Interface

    Public Class Cell
        Public Property Content As ICellContent
        ''' <summary>The columns the cell covers, from its own to the right.</summary>
        Public Property ColumnSpan As Integer = 1
        Public Property IsDrawCellFrame As Boolean = True
    End Class

    ''' <summary>
    ''' A table at a place of the page frame's client area (millimetres): a header row over
    ''' rows of cells. The column widths are shares of the table width.
    ''' </summary>
    Public Class Table

        Private ReadOnly m_x As Single
        Private ReadOnly m_y As Single
        Private ReadOnly m_columnWidths As Single()
        Private ReadOnly m_rowsHeight As New Dictionary(Of Integer, Single)

        Public Sub New(x As Single, y As Single, width As Double, rows As Integer, columnWidths As Double())
            m_x = x
            m_y = y
            Dim total = columnWidths.Sum()
            m_columnWidths = columnWidths.Select(Function(w) CSng(w * width / total)).ToArray()
            Me.Rows = rows
            HeaderCells = Enumerable.Range(0, columnWidths.Length).Select(Function(c) New Cell).ToArray()
            Cells = New Cell(rows - 1, columnWidths.Length - 1) {}
            For r = 0 To rows - 1
                For c = 0 To columnWidths.Length - 1
                    Cells(r, c) = New Cell
                Next
            Next
        End Sub

        Public ReadOnly Property Rows As Integer
        Public ReadOnly Property HeaderCells As Cell()
        Public ReadOnly Property Cells As Cell(,)
        Public Property HeaderHeight As Single
        ''' <summary>The height of a row whose RowsHeight is not set.</summary>
        Public Property RowHeight As Single

        Public Property RowsHeight(row As Integer) As Single
            Get
                Dim height As Single
                Return If(m_rowsHeight.TryGetValue(row, height), height, RowHeight)
            End Get
            Set(value As Single)
                m_rowsHeight(row) = value
            End Set
        End Property

        ''' <summary>
        ''' Draws the table when the frame's current row lies on the page being printed, and goes
        ''' on in the frame at the first row below the table either way.
        ''' </summary>
        Public Sub Draw(g As Graphics, pageFrame As Global.SellaVia.PageFrame)
            Dim y As Single = m_y
            Dim onPage = pageFrame.Page = pageFrame.PageOfRow(pageFrame.Row)
            If onPage AndAlso HeaderHeight > 0 Then DrawRow(g, HeaderCells, y, HeaderHeight)
            y += HeaderHeight
            For r = 0 To Rows - 1
                Dim row = Enumerable.Range(0, m_columnWidths.Length).Select(Function(c) Cells(r, c)).ToArray()
                If onPage Then DrawRow(g, row, y, RowsHeight(r))
                y += RowsHeight(r)
            Next
            pageFrame.SetRowAtCurrentY(y + pageFrame.HeightRow)
        End Sub

        Private Sub DrawRow(g As Graphics, row As Cell(), y As Single, height As Single)
            Using pen As New Pen(Color.Black, 0.25F)
                Dim x As Single = m_x
                Dim c = 0
                While c < row.Length
                    Dim span = System.Math.Max(1, System.Math.Min(row(c).ColumnSpan, row.Length - c))
                    Dim rect As New RectangleF(x, y, m_columnWidths.Skip(c).Take(span).Sum(), height)
                    ' The content gets its cell in pixels: libgdiplus takes the rectangle given to
                    ' DrawString in pixels whatever the page unit, so a cell in millimetres stays empty.
                    ' The clip goes along, as libgdiplus keeps it in the page unit it was set in.
                    Dim state = g.Save()
                    Dim toPixels = If(g.PageUnit = GraphicsUnit.Millimeter, g.DpiX / 25.4F, 1)
                    Dim clip = g.ClipBounds
                    g.PageUnit = GraphicsUnit.Pixel
                    g.SetClip(New RectangleF(clip.X * toPixels, clip.Y * toPixels, clip.Width * toPixels, clip.Height * toPixels))
                    row(c).Content?.Draw(g, New RectangleF(rect.X * toPixels, rect.Y * toPixels, rect.Width * toPixels, rect.Height * toPixels))
                    g.Restore(state)
                    If row(c).IsDrawCellFrame Then g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                    x += rect.Width
                    c += span
                End While
            End Using
        End Sub

    End Class

End Namespace
