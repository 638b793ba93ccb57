Imports System.Drawing
Imports SellaVia

Public Class PageFrameTests

    ''' <summary>
    ''' At 5 pixels per millimetre an A4 sheet is 1050 by 1485 pixels.
    ''' </summary>
    Private Const PixelsPerMm As Single = 5

    ''' <summary>An A4 sheet at 5 pixels per millimetre, white.</summary>
    Private Shared Function NewSheet() As Bitmap
        Dim sheet As New Bitmap(CInt(210 * PixelsPerMm), CInt(297 * PixelsPerMm))
        ' 25.4 * 5 = 127 dpi, which is 5 pixels per millimetre, so the millimetre rectangles Ink
        ' takes line up with the pixels drawn.
        sheet.SetResolution(25.4F * PixelsPerMm, 25.4F * PixelsPerMm)
        Using g = Graphics.FromImage(sheet)
            g.Clear(Color.White)
        End Using
        Return sheet
    End Function

    Private Shared Function NewFrame() As PageFrame
        Dim frame As New PageFrame
        frame.Init(New Print_PHYSICAL, New Font("Arial", 9))
        Return frame
    End Function

    ''' <summary>Dark pixels inside a rectangle given in millimetres.</summary>
    Private Shared Function Ink(sheet As Bitmap, area As RectangleF) As Integer
        Dim count = 0
        ' Millimetres become pixels by multiplying by 5, e.g. 10 to 20 mm is columns 50 to 99; the
        ' upper bound is clipped to the sheet, and a red channel under 128 counts as ink on the
        ' white sheet.
        For x = CInt(area.Left * PixelsPerMm) To System.Math.Min(sheet.Width, CInt(area.Right * PixelsPerMm)) - 1
            For y = CInt(area.Top * PixelsPerMm) To System.Math.Min(sheet.Height, CInt(area.Bottom * PixelsPerMm)) - 1
                If sheet.GetPixel(x, y).R < 128 Then count += 1
            Next
        Next
        Return count
    End Function

    <Fact>
    Public Sub Rows_AdvanceByTheRowHeight_AndRunOverOntoTheNextPage()
        Dim frame = NewFrame()
        Dim rowsPerPage = 0
        ' The same frame is drawn once per page with the same rows, as a printout does; only rows
        ' belonging to frame.Page may ink that page's sheet.
        For page = 1 To 2
            frame.Page = page
            Using sheet = NewSheet(), g = Graphics.FromImage(sheet)
                frame.Draw(g, "S. " & page, "Pos 1")
                Dim client = frame.ClientBound
                ' After Draw the frame stands on row 1, with Current one row height below the
                ' client top.
                Assert.Equal(1, frame.Row)
                Assert.Equal(client.Top + frame.HeightRow, frame.Current.Y, 3)
                ' Row count: the first row takes row 1, the skip advances rowsPerPage - 2 rows
                ' without drawing, and the bold line fills the last row, so the next row is the
                ' first of page 2.
                rowsPerPage = frame.RowDistanceToPageEnd()
                Assert.True(rowsPerPage > 30)

                frame.OutTextRow(g, "first row")
                Assert.Equal(client.Top + 2 * frame.HeightRow, frame.Current.Y, 3)
                frame.OutTextRow(rowsPerPage - 2)
                frame.OutTextRowf(g, "</BOLD/last row of page 1/>")
                ' The client area is full: the next row is the first of page 2.
                Assert.Equal(2, frame.PageOfRow(frame.Row))
                Assert.Equal(client.Top + frame.HeightRow, frame.Current.Y, 3)
                frame.OutTextRow(g, "first row of page 2")

                Dim firstRow As New RectangleF(client.Left, client.Top, client.Width, frame.HeightRow)
                ' The last row of page 1 sits rowsPerPage - 1 row heights below the client top.
                Dim lastRow As New RectangleF(client.Left, client.Top + (rowsPerPage - 1) * frame.HeightRow, client.Width, frame.HeightRow)
                ' Each pass draws only the rows of its own page.
                Assert.True(Ink(sheet, firstRow) > 0)
                If page = 1 Then Assert.True(Ink(sheet, lastRow) > 0) Else Assert.Equal(0, Ink(sheet, lastRow))
                ' The band between first and last row, inset by 1 mm, stays blank because the
                ' skipped rows draw nothing.
                Assert.Equal(0, Ink(sheet, New RectangleF(client.Left, firstRow.Bottom + 1, client.Width, lastRow.Top - firstRow.Bottom - 2)))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub MultiRowText_WrapsToTheClientWidth()
        Dim frame = NewFrame()
        Using sheet = NewSheet(), g = Graphics.FromImage(sheet)
            frame.Draw(g, String.Empty, String.Empty)
            Dim client = frame.ClientBound
            ' Narrowed as the printing parts do, to leave room for an image on the right.
            frame.ClientBound = New RectangleF(client.X, client.Y, 60, client.Height)
            ' Ten repetitions of a 14-character phrase make 149 characters, which need at least
            ' three lines at 60 mm.
            Dim text = String.Join(" ", Enumerable.Repeat("a row of words", 10))
            frame.OutTextMultiRowf(g, text, "</BOLD/{0}/>")

            ' Draw left the frame on row 1, so the rows written are Row - 1.
            Dim rows = frame.Row - 1
            Assert.True(rows >= 3, $"{rows} rows")
            Dim written As New RectangleF(client.Left, client.Top, 60, rows * frame.HeightRow)
            Assert.True(Ink(sheet, written) > 0)
            ' The first line fills the narrowed width, nothing lies right of it, and the last line is on the last row.
            Assert.True(Ink(sheet, New RectangleF(client.Left + 45, client.Top, 15, frame.HeightRow)) > 0)
            Assert.Equal(0, Ink(sheet, New RectangleF(client.Left + 61, client.Top, client.Width - 61, rows * frame.HeightRow)))
            Assert.True(Ink(sheet, New RectangleF(client.Left, client.Top + (rows - 1) * frame.HeightRow, 60, frame.HeightRow)) > 0)
        End Using
    End Sub

    <Fact>
    Public Sub Table_IsDrawnOnItsPageOnly_AndTheRowsGoOnBelowIt()
        Dim frame = NewFrame()
        For page = 1 To 2
            frame.Page = page
            Using sheet = NewSheet(), g = Graphics.FromImage(sheet)
                frame.Draw(g, String.Empty, String.Empty)
                Dim client = frame.ClientBound
                ' The table is 100 mm wide with three rows; with an 8 mm header and 6 mm rows it
                ' is 8 + 3 * 6 = 26 mm high, starting at the frame's current row.
                Dim table As New FentaVan.Printing.Table.Table(client.X, frame.Current.Y, 100, 3, {1.0, 1.0})
                table.HeaderHeight = 8
                table.RowHeight = 6
                table.Draw(g, frame)

                ' The checked area is 101 mm wide so ink from the table's right edge counts too.
                Dim area As New RectangleF(client.X, client.Top + frame.HeightRow, 101, 8 + 3 * 6)
                If page = 1 Then Assert.True(Ink(sheet, area) > 0) Else Assert.Equal(0, Ink(sheet, area))
                ' The next row lies wholly below the table's 26 mm.
                Assert.True(frame.Current.Y - frame.HeightRow >= area.Bottom - 0.001)
                Assert.True(frame.Current.Y - 2 * frame.HeightRow < area.Bottom)
            End Using
        Next
    End Sub

End Class
