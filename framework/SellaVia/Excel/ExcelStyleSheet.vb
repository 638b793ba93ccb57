Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Excel

    ''' <summary>
    ''' The cell styles of the exported sheets, by style index: 0 plain, 1 bold, 2 framed,
    ''' 3 framed number (right), 4 title (bold, large), 5 table header (bold, framed, grey),
    ''' 6 framed text.
    ''' </summary>
    Public Class ExcelStyleSheet

        Public Sub Save(stylesPart As WorkbookStylesPart)
            ' Font ids are 0 regular 11 pt, 1 bold 11 pt, 2 bold 14 pt; the cell formats below
            ' refer to these positions.
            Dim fonts As New Fonts(
                New Font(New FontSize With {.Val = 11}, New FontName With {.Val = "Calibri"}),
                New Font(New Bold(), New FontSize With {.Val = 11}, New FontName With {.Val = "Calibri"}),
                New Font(New Bold(), New FontSize With {.Val = 14}, New FontName With {.Val = "Calibri"}))
            ' Ids 0 (none) and 1 (gray125) are the two fills spreadsheet readers expect first, so
            ' the grey header fill has to be id 2.
            Dim fills As New Fills(
                New Fill(New PatternFill With {.PatternType = PatternValues.None}),
                New Fill(New PatternFill With {.PatternType = PatternValues.Gray125}),
                New Fill(New PatternFill(New ForegroundColor With {.Rgb = HexBinaryValue.FromString("FFD9D9D9")}) With {.PatternType = PatternValues.Solid}))
            ' Border 0 has no lines, border 1 thin lines on all four sides.
            Dim borders As New Borders(
                New Border(),
                New Border(New LeftBorder With {.Style = BorderStyleValues.Thin}, New RightBorder With {.Style = BorderStyleValues.Thin},
                           New TopBorder With {.Style = BorderStyleValues.Thin}, New BottomBorder With {.Style = BorderStyleValues.Thin}, New DiagonalBorder()))
            ' The order of these formats gives the style indexes of the class summary, e.g. index
            ' 5 is font 1, fill 2, border 1: bold, grey and framed; indexes 2 and 6 come out
            ' alike.
            Dim formats As New CellFormats(
                Format(0, 0, 0),
                Format(1, 0, 0),
                Format(0, 0, 1),
                Format(0, 0, 1, HorizontalAlignmentValues.Right),
                Format(2, 0, 0),
                Format(1, 2, 1),
                Format(0, 0, 1))
            ' The children go in the schema's order of fonts, fills, borders and cell formats.
            stylesPart.Stylesheet = New Stylesheet(fonts, fills, borders, formats)
            stylesPart.Stylesheet.Save()
        End Sub

        Private Shared Function Format(font As UInteger, fill As UInteger, border As UInteger, Optional alignment As HorizontalAlignmentValues? = Nothing) As CellFormat
            ' A part is marked as applied only when its id is not the default 0, e.g. Format(2, 0,
            ' 0) applies the font alone.
            Dim cellFormat As New CellFormat With {.FontId = font, .FillId = fill, .BorderId = border, .ApplyFont = font <> 0, .ApplyFill = fill <> 0, .ApplyBorder = border <> 0}
            If alignment.HasValue Then
                ' Only the framed number style, index 3, gets an alignment child.
                cellFormat.Append(New Alignment With {.Horizontal = alignment.Value})
                cellFormat.ApplyAlignment = True
            End If
            Return cellFormat
        End Function

    End Class

End Namespace
