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
    Private Shared Function RenderPartsList(printing As IPrinting, position As IPosition, ByRef hasMorePages As Boolean, Optional subject As EPrintSubject = EPrintSubject.PartsList) As Integer
        Dim printer As New SellaVia.Print_PHYSICAL()
        Dim doc As New PrintDocument()
        printer.SetDefaultMarginBounds(doc)
        Dim frame As New SellaVia.PageFrame()
        frame.Init(printer, New Font("Arial", 9))
        DirectCast(printing, IMergedPrintingItem).Init(position, subject, printing.Options, frame)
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

    ''' <summary>The programs' Services entries the results printout reads.</summary>
    Private Const ProgramServices As String =
        "<Services>" &
        "<service id='DesignCode' type='SellaVia.Common.IDesignCodeService, SellaVia' assembly='HITProject' implementationType='HIT.Project.HITDesignCodeFactory' />" &
        "<service id='MeasureUnit' type='SellaVia.Common.IMeasureUnitService, SellaVia' assembly='HITProject' implementationType='HIT.Project.HitMeasurementServiceFactory'><AdditionalRegistrations><x>HIT.Project.IHitMeasurementService, HITProject</x></AdditionalRegistrations></service>" &
        "<service id='ViewController' type='SellaVia.Common.IViewController, SellaVia' assembly='HITProject' implementationType='HIT.Project.ViewControllerFactory'><AdditionalRegistrations><x>SellaVia.Services.IDataElementService, SellaVia</x></AdditionalRegistrations></service>" &
        "<service id='HitDataBase' type='HIT.Contract.IHitDataBase, HIT.Contract' assembly='HITData' implementationType='HIT.Data.DataBaseFactory' />" &
        "<service id='TVName' type='HIT.Contract.ITVName, HIT.Contract' assembly='HITData' implementationType='HIT.Data.TVNameFactory' />" &
        "<service id='Selection' type='HIT.Contract.IHitSelection, HIT.Contract' assembly='HITSelection' implementationType='HIT.Selection.SelectionFactory' />" &
        "<service id='SelectionObjects' type='HIT.Contract.IHitSelectionObjectFactory, HIT.Contract' assembly='HITSelection' implementationType='HIT.Selection.HitSelectionObjectFactoryFactory' />" &
        "<service id='Calculation' type='HIT.Contract.ICalculation, HIT.Contract' assembly='HITFEM' implementationType='HIT.FEM.FemCalculationFactory' />" &
        "<service id='Validating' type='HIT.Contract.IValidatingController, HIT.Contract' assembly='HITValidating' implementationType='HIT.Validating.ValidatingControllerFactory' />" &
        "</Services>"

    Private Shared Function CreatePrinting(Optional container As IServiceProvider = Nothing) As IPrinting
        Dim service = New HIT.Printing.PrintingFactory().CreateService()
        DirectCast(service, SellaVia.Services.IDelayLoadService).OnContainerLoadFinished(If(container, CType(ApplicationServices.GetInstance(), IServiceProvider)))
        Return DirectCast(service, IPrinting)
    End Function

    ''' <summary>After the splash screen the program runs in its entry assembly's neutral language (the one the language list offers); the printing service is created under it.</summary>
    <Fact>
    Public Sub ThePrintingServiceIsCreatedUnderTheProgramsLanguage()
        Dim neutral = GetType(HIT.Windows.frmMain).Assembly.GetCustomAttributes(GetType(Resources.NeutralResourcesLanguageAttribute), False).Cast(Of Resources.NeutralResourcesLanguageAttribute)().Single()
        Assert.Contains(neutral.CultureName, ProgramProperties.UI_Languages)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(neutral.CultureName)

        Assert.NotNull(CreatePrinting().Options)
    End Sub

    ''' <summary>Under the invariant culture (as Mono gives with LANG=C) the printing service and its options are created.</summary>
    <Fact>
    Public Sub ThePrintingServiceIsCreatedUnderTheInvariantCulture()
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture

        Assert.NotNull(CreatePrinting().Options)
    End Sub

    ''' <summary>The results printout of a position builds and writes its first page (input and graphics left out).</summary>
    <Fact>
    Public Sub TheResultsPrintoutOfAPositionWritesItsFirstPage()
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim section As New Xml.XmlDocument()
        section.LoadXml(ProgramServices)
        Dim container = DirectCast(New ServiceContainerConfigHandler().Create(Nothing, Nothing, section.DocumentElement), System.ComponentModel.Design.ServiceContainer)
        Try
            Dim a = ProjectFileTests.NewPosition("A")
            DirectCast(container.GetService(GetType(SellaVia.Common.IDesignCodeService)), SellaVia.Common.IDesignCodeService).SetCodeAsString(a.GeneralStatements.DesignCode)
            Dim viewController = DirectCast(container.GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController)
            viewController.Enabled = True
            viewController.Model = a
            DirectCast(container.GetService(GetType(ICalculation)), ICalculation).Start()
            Dim printing = CreatePrinting(container)
            ' Input heads its page with the entry assembly's version, which the test host lacks.
            Dim options = DirectCast(printing.Options, IResultPrintOption)
            options.Graphic = 0
            options.Input = False
            Dim more As Boolean

            Dim dark = RenderPartsList(printing, a, more, EPrintSubject.Results)

            Assert.True(dark > 2000, $"{dark} dark pixels")
        Finally
            container.Dispose()
        End Try
    End Sub

    Private Shared Function DarkColumns(draw As Action(Of Graphics)) As Integer()
        Using bmp As New Bitmap(800, 100)
            bmp.SetResolution(200, 200)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.PageUnit = GraphicsUnit.Millimeter
                draw(g)
            End Using
            Return Enumerable.Range(0, bmp.Width).Where(Function(x) Enumerable.Range(0, bmp.Height).Any(Function(y) bmp.GetPixel(x, y).GetBrightness() < 0.5F)).ToArray()
        End Using
    End Function

    ''' <summary>A markup line on a page in millimetres: a bold run goes on where the text before it ends, and a tab stop does not take the tag after it along.</summary>
    <Fact>
    Public Sub MarkupRunsFollowEachOtherAndTabsKeepTheNextTag()
        Dim font As New Font("Arial", 9)
        Dim plain = DarkColumns(Sub(g) Call New SellaVia.FString().Draw("abcd", g, font, Brushes.Black, 5, 2))
        Dim marked = DarkColumns(Sub(g) Call New SellaVia.FString().Draw("ab</BOLD/cd/>", g, font, Brushes.Black, 5, 2))
        Dim tabbed = DarkColumns(Sub(g) Call New SellaVia.FString().Draw("</tab[40]/></BOLD/X/>", g, font, Brushes.Black, 5, 2))

        Assert.InRange(marked.Last(), plain.Last() - 2, plain.Last() + 6)
        ' 45 mm at 200 dpi is pixel 354.
        Assert.InRange(tabbed.First(), 352, 362)
    End Sub

    ''' <summary>A table cell of the printed pages (as on the EnEV page) draws its text inside the cell of a page in millimetres.</summary>
    <Fact>
    Public Sub ATableCellDrawsItsTextInsideItsCell()
        Dim frame As New SellaVia.PageFrame()
        frame.Init(Nothing, New Font("Arial", 9))
        ' The cell spans 10 to 40 mm: pixels 79 to 315 at 200 dpi.
        Dim table As New FentaVan.Printing.Table.Table(10, 2, 30, 1, {1.0})
        table.RowHeight = 8
        table.Cells(0, 0).IsDrawCellFrame = False
        ' 042's ValueCell (Friend), without its frame edges.
        Dim cell = Activator.CreateInstance(GetType(HIT.Printing.PrintingFactory).Assembly.GetType("HIT.Printing.ValueCell", True), "1,400", frame.Font)
        cell.GetType().GetProperty("FrameCell").SetValue(cell, 0)
        table.Cells(0, 0).Content = DirectCast(cell, FentaVan.Printing.Table.ICellContent)

        Dim drawn = DarkColumns(Sub(g) table.Draw(g, frame))

        Assert.NotEmpty(drawn)
        Assert.InRange(drawn.First(), 80, 314)
        Assert.InRange(drawn.Last(), 80, 314)
    End Sub

    ''' <summary>Text written without a line end moves the frame's place along (the circled position number follows "Position"); a tab later in the row still counts from the row's start.</summary>
    <Fact>
    Public Sub TextWithoutALineEndMovesTheCurrentPlaceAlong()
        Dim frame As New SellaVia.PageFrame()
        frame.Init(Nothing, New Font("Arial", 9))
        Dim afterLabel As Single

        Dim drawn = DarkColumns(Sub(g)
                                    frame.OutTextRowf(g, "Position  ", False)
                                    afterLabel = frame.Current.X
                                    frame.OutTextRowf(g, "</tab[40]/>X")
                                End Sub)

        Assert.InRange(afterLabel, 5, 20)
        ' 40 mm at 200 dpi is pixel 315.
        Assert.InRange(drawn.Last(), 313, 330)
    End Sub

    ''' <summary>The US printout's site-reinforcement note on a row narrower than its first word prints every word, one row each, below its empty row and caption.</summary>
    <Fact>
    Public Sub ANoteOnARowNarrowerThanItsWordsPrintsEveryWord()
        Dim frame As New SellaVia.PageFrame()
        frame.Init(Nothing, New Font("Arial", 9))
        frame.ClientBound = New RectangleF(0, 0, 5, 1000)
        Dim note As New HIT.Printing.SpecificPrinting_HIT2_US(New Mock(Of IServiceProvider)().Object) With {.PageFrame = frame}
        Dim text = GetType(HIT.Printing.PrintingFactory).Assembly.GetType("HIT.Printing.My.Resources.SpecificPrintingRes", True).GetProperty("LayingNecessarySiteReinforcement", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)

        DarkColumns(Sub(g) note.PrintBuildingSiteReinforcement(g, 1))

        Assert.Equal(1 + 2 + CStr(text).Split(" "c).Length, frame.Row)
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
