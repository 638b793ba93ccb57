/*
 * Base for exporters that write a one-sheet Excel workbook from a source of type T. ExportTo
 * passes the file name to the inherited Create and logs any exception. setContent builds the
 * workbook, a single sheet named SheetName, the sheet view and the stylesheet. It then calls the
 * subclass's createSheetData to fill the rows, and getCell builds each cell.
 */
using System;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Spreadsheet;
using SellaVia.Excel;
using SellaVia.Log;
using HIT.Contract;
using Workbook = DocumentFormat.OpenXml.Spreadsheet.Workbook;
using Worksheet = DocumentFormat.OpenXml.Spreadsheet.Worksheet;

namespace HIT.Export.Excel
{
    internal abstract class AExcelExporter<T> : ExcelFile, IExporter
    {
        protected T Source { get; private set; }
        /// <summary>
        /// setContent uses this as the sheet's Name, so a subclass sets it in its constructor.
        /// </summary>
        protected string SheetName { get; set; }

        public AExcelExporter(T source)
        {
            Source = source;
        }

        /// <summary>
        /// Any exception from Create is logged as an error and not rethrown, so the caller cannot
        /// tell from this method whether the file was written.
        /// </summary>
        public void ExportTo(string fileName)
        {
            try
            {
                Create(fileName);
            }
            catch (Exception e)
            {
                LogWriter.Write(ELogType.Error, e);
            }
        }
            
        protected override void setContent()
        {
            // The sheet part's relationship id inside the workbook part; the Sheet entry below
            // uses it to link the workbook to this worksheet.
            var worksheetId = WorkbookPart.GetIdOfPart(SheetPart);

            // Create the Workbook object and all its required descendants to make the necessary connections
            var workbook = new Workbook();
            var fileVersion = new FileVersion { ApplicationName = "Microsoft Office Excel" };
            var worksheet = new Worksheet();
            // The worksheet is attached before createSheetData runs, because subclasses read
            // SheetPart.Worksheet to add columns, rows and merges.
            SheetPart.Worksheet = worksheet;
            worksheet.GetFirstChildOrCreate<SheetViews>().GetFirstChildOrCreate<SheetView>().ShowGridLines = false; //dont show grid lines
            worksheet.GetFirstChildOrCreate<SheetViews>().GetFirstChildOrCreate<SheetView>().ShowRowColHeaders = false;//dont show row-/column-header
            worksheet.GetFirstChildOrCreate<SheetViews>().GetFirstChildOrCreate<SheetView>().WorkbookViewId = 0;
            new ExcelStyleSheet().Save(StylesPart);
            var sheets = new Sheets();
            var sheet = new Sheet
            {
                Name = SheetName,
                SheetId = 1,
                Id = worksheetId
            };
            sheets.Append(sheet);

            workbook.Append(fileVersion);
            workbook.Append(sheets);

            // The worksheet is saved after this call, so the save includes everything the subclass
            // adds.
            createSheetData();

            SheetPart.Worksheet.Save();

            Document.WorkbookPart.Workbook = workbook;
        }

        protected abstract void createSheetData();

        /// <summary>
        /// For example, ("a", x, 3) gives reference "a3". Only an int becomes a numeric cell; every
        /// other type, including other numbers, is written as inline text through ToString, so
        /// content must not be null.
        /// </summary>
        protected Cell getCell(string column, object content, int row, uint styleIndex = 6)
        {
            if (content is int)
            {
                return new Cell
                {
                    CellReference = column + row,
                    CellValue = new CellValue(content.ToString()),
                    DataType = CellValues.Number,
                    StyleIndex = styleIndex
                };
            }

            return new Cell
            {
                CellReference = column + row,
                DataType = CellValues.InlineString,
                InlineString = new InlineString { Text = new Text { Text = content.ToString() } },
                StyleIndex = styleIndex
            };
        }
    }
}
