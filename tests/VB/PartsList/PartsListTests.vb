Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Spreadsheet
Imports DocumentFormat.OpenXml.Packaging
Imports HIT.Contract
Imports HIT.PartsList
Imports HIT.Project
Imports HIT.Services
Imports Moq
Imports SellaVia.Windows

''' <summary>
''' xUnit does not run tests of one collection in parallel. This keeps these tests apart from the
''' others in "HitData", which also change the shared project data.
''' </summary>
<Collection("HitData")>
Public Class PartsListTests
    Implements IDisposable

    ''' <summary>
    ''' This is captured before the constructor body switches the culture, so Dispose can restore
    ''' the caller's culture.
    ''' </summary>
    Private ReadOnly mCulture As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The tables page takes the address country from the culture name ("de-DE" gives "DE").
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        ' The project singleton is rebuilt for every test, so each test starts from the same three
        ' balcony rows.
        BuildProject()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = mCulture
    End Sub

    ''' <summary>
    ''' Only Type, ArticleNumber and Count are set up, and they are the members the rows and sums
    ''' below show.
    ''' </summary>
    Private Shared Function Element(type As String, articleNumber As String, count As Integer) As IHitSumElements
        Dim mock As New Mock(Of IHitSumElements)()
        mock.SetupGet(Function(e) e.Type).Returns(type)
        mock.SetupGet(Function(e) e.ArticleNumber).Returns(articleNumber)
        mock.SetupGet(Function(e) e.Count).Returns(count)
        Return mock.Object
    End Function

    ''' <summary>Position A (3 balconies: 4 x 4711, 1 x 4712) at the root, B (2 balconies: 5 x 4711) in "Haus B".</summary>
    Private Shared Sub BuildProject()
        Dim data = HitData.GetInstance()
        ' The specification is set before Clear, and the root's first entry is then taken as
        ' position A, so the two steps keep this order.
        SellaVia.Data.StructureComponent.SpecificationForNewPosition = ProjectFileTests.NewPosition("A")
        data.Clear()
        Dim a = DirectCast(data.RootComponent.List(0), HitPosition)
        a.Text = "A"
        a.Count = 3
        a.Results.PosElementList.Add(Element("HIT-MVX", "4711", 4))
        a.Results.PosElementList.Add(Element("HIT-V", "4712", 1))
        Dim b = ProjectFileTests.NewPosition("B")
        b.Count = 2
        b.Results.PosElementList.Add(Element("HIT-MVX", "4711", 5))
        data.AddComponent("Haus B").Add(b)
    End Sub

    ''' <summary>
    ''' Both lists are flattened into one string: the single rows (No, Position, Description,
    ''' StockNo, balconies, count), then " || ", then the sums. One assertion then checks order and
    ''' values together.
    ''' </summary>
    Private Shared Function Rows(list As IPartsListy) As String
        Return String.Join(" | ", list.PartsListSinglePositionsList.Select(Function(r) $"{r.No} {r.Position} {r.Description} {r.StockNo} {r.NumberOfBalconies} {r.NumberOfPosition}")) & " || " &
               String.Join(" | ", list.PartsListSumOfPositionsList.Select(Function(r) $"{r.No} {r.Description} {r.StockNo} {r.QuantitySum}"))
    End Function

    ''' <summary>The selection page as the wizard shows it, with the parts list emptied as the wizard does on load.</summary>
    Private Shared Function ShowSelectionPage() As frmTreeViewSelection
        PartsListy.GetInstance().Clear()
        Dim page As New frmTreeViewSelection()
        page.Show()
        Return page
    End Function

    <Fact>
    Public Sub TickedPositionsGiveTheirRowsAndTheSumOfEqualElements()
        Using page = ShowSelectionPage()
            ' The page's BeforeIndexChanged is called directly and fills the parts list from the
            ' ticked tree nodes.
            page.BeforeIndexChanged(page, EventArgs.Empty)
        End Using

        Dim list = ApplicationServices.getSingletonService(Of IPartsListManager)().PartsListy
        ' A has 3 balconies, so 4 × 3 = 12 of 4711 and 1 × 3 = 3 of 4712. B has 2, so 5 × 2 = 10.
        ' The sum for 4711 is 12 + 10 = 22, and the balconies total 3 + 2 = 5.
        Assert.Equal("1 Positionen\A HIT-MVX 4711 3 12 | 2 Positionen\A HIT-V 4712 3 3 | 3 Positionen\Haus B\B HIT-MVX 4711 2 10" &
                     " || 1 HIT-MVX 4711 22 | 2 HIT-V 4712 3", Rows(list))
        Assert.Equal(5, list.TotalNumberOfBalconies)
    End Sub

    <Fact>
    Public Sub AnUntickedComponentLeavesItsPositionsOut()
        Using page = ShowSelectionPage()
            Dim tree = DirectCast(page.Controls("TreeView1"), TriStateTreeView)
            Dim root = tree.Nodes(0)
            Dim component = root.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Haus B")
            ' As the user's click on the component's box does.
            component.Checked = False
            Assert.Equal(CheckBoxState.Unchecked, tree.GetTreeNodeState(component.Nodes(0)))
            Assert.Equal(CheckBoxState.Indeterminate, tree.GetTreeNodeState(root))

            page.BeforeIndexChanged(page, EventArgs.Empty)
        End Using

        ' With B left out, its row disappears and the sum for 4711 falls from 22 to 12.
        Assert.Equal("1 Positionen\A HIT-MVX 4711 3 12 | 2 Positionen\A HIT-V 4712 3 3 || 1 HIT-MVX 4711 12 | 2 HIT-V 4712 3", Rows(PartsListy.GetInstance()))
    End Sub

    <Fact>
    Public Sub WizardMovesNextToTheTablesAndBackToTheSelection()
        Dim seen As New List(Of String)
        ' The handler is declared before it is assigned so the lambda can remove itself. Removing
        ' it first means it runs only on the first idle of the modal wizard's message loop.
        Dim onIdle As EventHandler = Nothing
        onIdle = Sub(sender, e)
                     RemoveHandler Application.Idle, onIdle
                     Dim wizard = Application.OpenForms.OfType(Of frmPartListWizard)().Single()
                     Try
                         Dim pages = wizard.Controls("DockPanel").Controls
                         Dim nextButton = DirectCast(wizard.Controls("ComtinueButton"), Button)
                         ' Each snapshot records the page shown, the Back and Export states, the
                         ' Next caption and the number of rows.
                         Dim state = Sub() seen.Add($"{pages(0).GetType().Name} back={wizard.Controls("BackButton").Enabled} export={wizard.Controls("btnExport").Visible} {nextButton.Text} rows={PartsListy.GetInstance().PartsListSinglePositionsList.Count}")
                         state()
                         ' Next fills the list (3 rows) on the way to the tables page. Going back
                         ' empties it again, as the selection page does on load.
                         nextButton.PerformClick()
                         state()
                         DirectCast(wizard.Controls("BackButton"), Button).PerformClick()
                         state()
                     Finally
                         ' Esc is pressed in Finally so the modal Show below returns even when a
                         ' step throws. Without it the test would not finish.
                         DirectCast(wizard.Controls("EscButton"), Button).PerformClick()
                     End Try
                 End Sub
        AddHandler Application.Idle, onIdle

        ' Opened modally as 001/047 open it; Esc closes it without output.
        ApplicationServices.getSingletonService(Of IPartsListManager)().Show()

        ' The captions are German because the constructor switched the culture to de-DE.
        Assert.Equal({"frmTreeViewSelection back=False export=False Weiter > rows=0",
                      "frmPartListTables back=True export=True Fertig stellen rows=3",
                      "frmTreeViewSelection back=False export=False Weiter > rows=0"}, seen)
    End Sub

    <Fact>
    Public Sub ExportWritesThePartsListToAnXlsxFile()
        Using page = ShowSelectionPage()
            page.BeforeIndexChanged(page, EventArgs.Empty)
        End Using
        ' A fresh temporary name keeps runs apart, and the Finally block deletes the file again.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Try
            ' As PartsListManager.Show does after the wizard's Export button.
            Dim manager = ApplicationServices.getSingletonService(Of IPartsListManager)()
            ApplicationServices.getSingletonService(Of IExportService)().GetExporter(manager).ExportTo(file)

            Using document = SpreadsheetDocument.Open(file, False)
                ' Cells are keyed by their upper-case reference, such as "A6", with their text as
                ' the value.
                Dim cells = document.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants(Of Cell)().ToDictionary(Function(c) c.CellReference.Value.ToUpperInvariant(), Function(c) c.InnerText)
                ' Positions from row 4, the sums from row 11 (after the blank row, the title and the header).
                Assert.Equal({"Positionen\Haus B\B", "4711", "2", "10"}, {"A6", "D6", "F6", "G6"}.Select(Function(r) cells(r)))
                ' B is the third position row, so it lands in row 6, and the first sum, HIT-MVX
                ' with 22, is in row 11.
                Assert.Equal({"HIT-MVX", "4711", "22"}, {"A11", "C11", "E11"}.Select(Function(r) cells(r)))
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
