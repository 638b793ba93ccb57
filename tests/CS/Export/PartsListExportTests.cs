/*
 * Writes a parts list to an .xlsx file with the exporter that the singleton IExportService gives
 * for a mocked IPartsListManager. The file is then read back with the Open XML SDK. The test holds
 * two single positions and one sum. It checks the sheet name, the row and column of each value,
 * and which cells are numbers and which are text. The finally block deletes the temp file whether
 * or not an assertion fails.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using HIT.Contract;
using HIT.Services;
using Moq;
using Xunit;

namespace HIT.Tests.Export
{
    public class PartsListExportTests
    {
        /// <summary>
        /// These plain classes implement the contract interfaces, so the exporter reads ordinary
        /// properties.
        /// </summary>
        private class PartsList : IPartsListy
        {
            public List<IPartsListSinglePositions> PartsListSinglePositionsList { get; set; }
            public List<IPartsListSumOfPositions> PartsListSumOfPositionsList { get; set; }
            /// <summary>
            /// Left at 0 here. None of the checked cells shows it.
            /// </summary>
            public int TotalNumberOfBalconies { get; set; }
        }

        private class SinglePosition : IPartsListSinglePositions
        {
            public int No { get; set; }
            public string Position { get; set; }
            public string Description { get; set; }
            public string StockNo { get; set; }
            public int NumberOfBalconies { get; set; }
            public int NumberOfPosition { get; set; }
        }

        private class SumOfPositions : IPartsListSumOfPositions
        {
            public int No { get; set; }
            public string Description { get; set; }
            public string StockNo { get; set; }
            public int QuantitySum { get; set; }
        }

        [Fact]
        public void TheExporterOfThePartsListManagerWritesThePositionsAndTheSumsToTheSheet()
        {
            var partsList = new PartsList
            {
                PartsListSinglePositionsList = new List<IPartsListSinglePositions>
                {
                    new SinglePosition { No = 1, Position = "Pos 1", Description = "HIT-HP MV 160", StockNo = "5042161", NumberOfBalconies = 2, NumberOfPosition = 6 },
                    new SinglePosition { No = 2, Position = "Pos 2", Description = "HIT-HP MV 180", StockNo = "5042181", NumberOfBalconies = 1, NumberOfPosition = 4 }
                },
                PartsListSumOfPositionsList = new List<IPartsListSumOfPositions>
                {
                    new SumOfPositions { No = 1, Description = "HIT-HP MV 160", StockNo = "5042161", QuantitySum = 12 }
                }
            };
            var manager = new Mock<IPartsListManager>();
            // Only PartsListy is set up; the mock's other members return defaults.
            manager.SetupGet(m => m.PartsListy).Returns(partsList);
            // The Guid name keeps parallel or repeated runs from sharing a file.
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xlsx");
            try
            {
                // 011 PartsListManager.Show: the export service's exporter for the manager writes the chosen file.
                ApplicationServices.getSingletonService<IExportService>().GetExporter(manager.Object).ExportTo(file);

                using (var document = SpreadsheetDocument.Open(file, false))
                {
                    var workbook = document.WorkbookPart;
                    Assert.Equal("Teileliste", workbook.Workbook.Descendants<Sheet>().Single().Name.Value);
                    // Keys are upper-cased references such as "F4". Cells not written to the sheet
                    // are not keys, which the ContainsKey checks rely on. Duplicate references
                    // would make ToDictionary throw.
                    var cells = workbook.WorksheetParts.Single().Worksheet.Descendants<Cell>()
                        .ToDictionary(c => c.CellReference.Value.ToUpperInvariant());
                    // Looking up a reference that is not in the dictionary throws
                    // KeyNotFoundException, which fails the test.
                    Func<string, string> text = reference => cells[reference].InnerText;

                    // Title row 1 (plain, no placeholder left), position header row 3, positions in rows 4 and 5.
                    Assert.Equal("Teileliste", text("A1"));
                    Assert.Equal("Artikelnummer", text("D3"));
                    // Position rows use columns A, B, D, F and G. Row 4 maps Position,
                    // Description, StockNo, NumberOfBalconies and NumberOfPosition.
                    Assert.Equal(new[] { "Pos 1", "HIT-HP MV 160", "5042161", "2", "6" }, new[] { "A4", "B4", "D4", "F4", "G4" }.Select(text));
                    Assert.Equal(new[] { "Pos 2", "HIT-HP MV 180", "5042181", "1", "4" }, new[] { "A5", "B5", "D5", "F5", "G5" }.Select(text));
                    // The counts are numbers, the stock number stays text.
                    Assert.Equal(CellValues.Number, cells["F4"].DataType.Value);
                    // The stock number is written as an inline string, so a numeric-looking value
                    // such as "5042161" stays text.
                    Assert.Equal(CellValues.InlineString, cells["D4"].DataType.Value);

                    // Row 6 stays empty, the composition title is row 7, its header row 9, the sums from row 10.
                    Assert.False(cells.ContainsKey("A6"));
                    Assert.Equal("Zusammensetzung", text("A7"));
                    Assert.Equal("gesamt", text("E9"));
                    // Sum rows use columns A, C and E. E10 holds QuantitySum 12.
                    Assert.Equal(new[] { "HIT-HP MV 160", "5042161", "12" }, new[] { "A10", "C10", "E10" }.Select(text));
                    Assert.Equal(CellValues.Number, cells["E10"].DataType.Value);
                    // One sum entry fills only row 10, so row 11 has no cell.
                    Assert.False(cells.ContainsKey("A11"));
                }
            }
            finally
            {
                // Runs after the using block has closed the document, so the file is no longer
                // open.
                File.Delete(file);
            }
        }
    }
}
