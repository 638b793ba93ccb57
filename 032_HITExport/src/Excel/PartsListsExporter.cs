/*
 * Writes a parts list to an Excel sheet over columns A to G as two tables, one of single positions
 * and one of summed positions. Each table has a merged title row above it. A running row index is
 * passed through the table methods, and each returns the row after its last data row so the next
 * block starts below it. Each row appends its cells and then merges the column pairs that hold the
 * wider text.
 */
using System.Collections.Generic;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Spreadsheet;
using SellaVia.Excel;
using SellaVia.Log;
using HIT.Contract;
using HIT.Export.Resource;

namespace HIT.Export.Excel
{
    internal class PartsListsExporter : AExcelExporter<IPartsListy>
    {
        public PartsListsExporter(IPartsListy source) : base(source)
        {
            SheetName = PartsList.SheetName;
        }

        protected override void createSheetData()
        {
            // Adds one Column element for each of columns 1 to 7 (A to G), each with a fixed width
            // of 12.
            Columns columns = SheetPart.Worksheet.GetFirstChildOrCreate<Columns>();
            for (uint index = 0; index < 7; ++index)
            {
                columns.Append(new OpenXmlElement[1]
                {
                    new Column
                    {
                        Min = index + 1U,
                        Max = index + 1U,
                        Width = 12.0,
                        CustomWidth = true
                    }
                });
            }

            SheetData sheetData = SheetPart.Worksheet.GetFirstChildOrCreate<SheetData>();
            // Trace with two single positions: title in row 1, blank row 2, table header in row 3,
            // data in rows 4 and 5, and writeTable returns 6. Row 6 stays blank, the composition
            // title goes in row 7, row 8 is blank and the second table header is in row 9.
            var startingRowIndex = 1;
            var row = new Row { RowIndex = (uint)startingRowIndex };
            row.Append(getCell("a", PartsList.SheetHeader, startingRowIndex, 4));
            sheetData.Append(row);
            SheetPart.Worksheet.MergeCells("A" + startingRowIndex, "G" + startingRowIndex);
            startingRowIndex++;
            startingRowIndex = writeTable(sheetData, Source.PartsListSinglePositionsList, ++startingRowIndex);

            // The pre-increment skips the row that writeTable returned, leaving an empty row
            // before this title. With an empty first list, writeTable returns 4, so this title
            // lands in row 5.
            row = new Row { RowIndex = (uint)++startingRowIndex };
            row.Append(getCell("a", PartsList.CompositionHeader, startingRowIndex, 4));
            sheetData.Append(row);
            SheetPart.Worksheet.MergeCells("A" + startingRowIndex, "G" + startingRowIndex);
            startingRowIndex++;
            startingRowIndex = writeTable(sheetData, Source.PartsListSumOfPositionsList, ++startingRowIndex);
        }

        /// <summary>
        /// The header row, in style 5, has empty C and E cells because B:C and D:E are merged. Each
        /// position takes the next row, with only A, B, D, F and G filled and the two counts in
        /// style 3. Returns the row after the last data row, e.g. a start of 3 with two positions
        /// returns 6.
        /// </summary>
        protected int writeTable(SheetData data, List<IPartsListSinglePositions> singlePositions, int startingRowIndex)
        {
            var index = startingRowIndex;
            var row = new Row { RowIndex = (uint)index };
            row.Append(getCell("a", Resource.PartsList.Position, index, 5));
            row.Append(getCell("b", Resource.General.Description, index, 5));
            row.Append(getCell("c", string.Empty, index, 5));
            row.Append(getCell("d", Resource.PartsList.ItemNumber, index, 5));
            row.Append(getCell("e", string.Empty, index, 5));
            row.Append(getCell("f", Resource.PartsList.NumberOfBalconies, index, 5));
            row.Append(getCell("g", Resource.PartsList.NumberPerPosition, index, 5));
            data.Append(row);
            SheetPart.Worksheet.MergeCells("B" + index, "C" + index);
            SheetPart.Worksheet.MergeCells("D" + index, "E" + index);
            // The lambda reassigns the captured row and pre-increments index, so each item sits
            // directly below the previous one.
            singlePositions.ForEach(e =>
            {
                row = new Row { RowIndex = (uint)(++index) };
                row.Append(getCell("a", e.Position, index));
                row.Append(getCell("b", e.Description, index));
                row.Append(getCell("d", e.StockNo, index));
                row.Append(getCell("f", e.NumberOfBalconies, index, 3));
                row.Append(getCell("g", e.NumberOfPosition, index, 3));
                data.Append(row);
                SheetPart.Worksheet.MergeCells("B" + index, "C" + index);
                SheetPart.Worksheet.MergeCells("D" + index, "E" + index);
            });
            return ++index;
        }

        /// <summary>
        /// Same pattern for summed positions: A:B holds the description, C:D the stock number and E
        /// the total. F and G appear only as empty styled header cells, and data rows use the
        /// default style 6.
        /// </summary>
        protected int writeTable(SheetData data, List<IPartsListSumOfPositions> sumPositions, int startingRowIndex)
        {
            var index = startingRowIndex;
            var row = new Row { RowIndex = (uint)index };
            row.Append(getCell("a", Resource.General.Description, index, 5));
            row.Append(getCell("b", string.Empty, index, 5));
            row.Append(getCell("c", Resource.PartsList.ItemNumber, index, 5));
            row.Append(getCell("d", string.Empty, index, 5));
            row.Append(getCell("e", Resource.PartsList.Total, index, 5));
            row.Append(getCell("f", string.Empty, index, 5));
            row.Append(getCell("g", string.Empty, index, 5));
            data.Append(row);
            SheetPart.Worksheet.MergeCells("A" + index, "B" + index);
            SheetPart.Worksheet.MergeCells("C" + index, "D" + index);
            sumPositions.ForEach(e =>
            {
                row = new Row { RowIndex = (uint)(++index) };
                row.Append(getCell("a", e.Description, index));
                row.Append(getCell("c", e.StockNo, index));
                row.Append(getCell("e", e.QuantitySum, index));
                data.Append(row);
                SheetPart.Worksheet.MergeCells("A" + index, "B" + index);
                SheetPart.Worksheet.MergeCells("C" + index, "D" + index);
            });
            return ++index;
        }
    }
}
