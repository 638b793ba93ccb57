Imports DocumentFormat.OpenXml.Packaging

Namespace Excel

    ''' <summary>
    ''' An Excel workbook with one worksheet, written by <see cref="Create"/>: the parts are made
    ''' first, then the subclass fills them in <see cref="setContent"/>.
    ''' </summary>
    Public MustInherit Class ExcelFile

        Protected Property Document As SpreadsheetDocument
        Protected Property WorkbookPart As WorkbookPart
        Protected Property SheetPart As WorksheetPart
        Protected Property StylesPart As WorkbookStylesPart

        ''' <summary>Writes the workbook into the file <paramref name="fileName"/>.</summary>
        Public Sub Create(fileName As String)
            Using spreadsheet = SpreadsheetDocument.Create(fileName, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
                Document = spreadsheet
                WorkbookPart = spreadsheet.AddWorkbookPart()
                SheetPart = WorkbookPart.AddNewPart(Of WorksheetPart)()
                StylesPart = WorkbookPart.AddNewPart(Of WorkbookStylesPart)()
                setContent()
                WorkbookPart.Workbook.Save()
            End Using
        End Sub

        Protected MustOverride Sub setContent()

    End Class

End Namespace
