Imports System.Drawing
Imports System.Drawing.Printing
Imports HIT.Contract
Imports HIT.PartsList
Imports HIT.Project
Imports HIT.Services
Imports Moq

<Collection("HitData")>
Public Class PrintingTests
    Implements IDisposable

    Private ReadOnly mCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The print options take the address country from the culture name ("de-DE" gives "DE").
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = mCulture
    End Sub

    Private Shared Function Element(type As String, articleNumber As String, count As Integer) As IHitSumElements
        Dim mock As New Mock(Of IHitSumElements)()
        mock.SetupGet(Function(e) e.Type).Returns(type)
        mock.SetupGet(Function(e) e.ArticleNumber).Returns(articleNumber)
        mock.SetupGet(Function(e) e.Count).Returns(count)
        Return mock.Object
    End Function

    ''' <summary>
    ''' Renders page 1 of the parts list as 039's merged printing does (no printer is installed here, so
    ''' PrintDocument.Print cannot run): the frame is drawn, then IMergedPrintingItem.Print draws the
    ''' content. Returns the dark pixels of the page and the page count the printout reports.
    ''' </summary>
    Private Shared Function RenderPartsList(printing As IPrinting, position As IPosition, ByRef hasMorePages As Boolean) As Integer
        Dim printer As New SellaVia.Print_PHYSICAL()
        Dim doc As New PrintDocument()
        printer.SetDefaultMarginBounds(doc)
        Dim frame As New SellaVia.PageFrame()
        frame.Init(printer, New Font("Arial", 9))
        DirectCast(printing, IMergedPrintingItem).Init(position, EPrintSubject.PartsList, printing.Options, frame)
        Using bmp As New Bitmap(827, 1169)
            bmp.SetResolution(100, 100)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                frame.Draw(g, "1", "Stückliste")
                Dim e As New PrintPageEventArgs(g, Rectangle.Empty, New Rectangle(0, 0, 827, 1169), doc.DefaultPageSettings)
                DirectCast(printing, IMergedPrintingItem).Print(doc, e)
                hasMorePages = e.HasMorePages
            End Using
            Dim dark As Integer = 0
            For y As Integer = 0 To bmp.Height - 1 Step 2
                For x As Integer = 0 To bmp.Width - 1 Step 2
                    If bmp.GetPixel(x, y).GetBrightness() < 0.5F Then dark += 1
                Next
            Next
            Return dark
        End Using
    End Function

    ''' <summary>The parts list of one position (2 balconies, 3 x 4711) printed on one page through the IPrinting service.</summary>
    <Fact>
    Public Sub ThePartsListPrintsItsRowsOnOnePage()
        Dim data = HitData.GetInstance()
        SellaVia.Data.StructureComponent.SpecificationForNewPosition = ProjectFileTests.NewPosition("A")
        data.Clear()
        Dim a = DirectCast(data.RootComponent.List(0), HitPosition)
        a.Count = 2
        a.Results.PosElementList.Add(Element("HIT-MVX", "4711", 3))
        Dim service = New HIT.Printing.PrintingFactory().CreateService()
        DirectCast(service, SellaVia.Services.IDelayLoadService).OnContainerLoadFinished(CType(ApplicationServices.GetInstance(), IServiceProvider))
        Dim printing = DirectCast(service, IPrinting)
        Dim more As Boolean

        PartsListy.GetInstance().Clear()
        Dim frameOnly = RenderPartsList(printing, a, more)
        Using page As New frmTreeViewSelection()
            page.Show()
            page.BeforeIndexChanged(page, EventArgs.Empty)
        End Using
        Dim withRows = RenderPartsList(printing, a, more)

        Assert.Equal(1, ApplicationServices.getSingletonService(Of IPartsListManager)().PartsListy.PartsListSinglePositionsList.Count)
        Assert.True(withRows > frameOnly, $"{withRows} dark pixels with rows, {frameOnly} without")
        Assert.False(more)
    End Sub

    ''' <summary>The result printout's design-code variant: geometry and design code lists match entry by entry (trimmed); no match gives the default printing (Nothing).</summary>
    <Theory>
    <InlineData("DIN 1045-1 HIT2", "Case2", "SpecificPrinting_HIT2_DIN1045_1")>
    <InlineData("DIN 1045-1 HIT2", "Case4", "SpecificPrinting_HIT2_DIN1045_1_ZV")>
    <InlineData("DIN 1045-1 HIT2", "Case1_3", "SpecificPrinting_HIT_SC")>
    <InlineData("CZ EC2 HIT2", "Case2", "SpecificPrinting_HIT2_CZ_Old")>
    <InlineData("XX HIT2", "Case2", Nothing)>
    Public Sub TheVariantIsPickedByItsGeometryCasesAndDesignCodes(designCode As String, geometryCase As String, expected As String)
        Dim found = HIT.Printing.SpecificPrintingFactory.GetSpecificPrintingType(designCode, geometryCase)
        Assert.Equal(expected, found?.Name)
    End Sub

End Class
