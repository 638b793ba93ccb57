Imports System.ComponentModel.Design
Imports System.Xml
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Selection
Imports Moq
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Services

''' <summary>019: the saved results rebuilt from a position's XML, and the cutting variants a selection offers.</summary>
Public Class SelectionTests

    Private Shared Function Node(xml As String) As XmlNode
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        Return doc.DocumentElement
    End Function

    ''' <summary>The position's &lt;Results&gt; as 018 writes it, inside the node the factory is handed.</summary>
    Private Shared Function SavedPosition(results As Results) As XmlNode
        Return Node("<Position>" & results.GetXMLValues() & "</Position>")
    End Function

    ''' <summary>The selection service as 007 loads it: created by its factory, then handed the container.</summary>
    Private Shared Function LoadedSelection(position As HitPosition) As IHitSelection
        Dim viewController As New Mock(Of IViewController)()
        viewController.As(Of IController)().SetupGet(Function(c) c.Model).Returns(position)
        Dim container As New ServiceContainer()
        container.AddService(GetType(IViewController), viewController.Object)
        Dim selection = DirectCast(New SelectionFactory().CreateService(), IHitSelection)
        DirectCast(selection, IDelayLoadService).OnContainerLoadFinished(container)
        Return selection
    End Function

    <Fact>
    Public Sub SavedResultsAreRebuiltFromThePositionXml()
        Dim results As New Results() With {.Automatic = False}
        results.PosElementList.Add(New Hit2SumElements(Node("<Position><Type value=""HIT-HP MVX-0807-20-100""/><MainType value=""MVX""/><Count value=""4""/></Position>")))
        results.LayingSectionList.Add(New SimpleLayingSection(Node(
            "<LayingSection><xStart value=""0""/><yStart value=""2000""/><xEnde value=""1500""/><yEnde value=""2000""/>" &
            "<Direction value=""X""/><Length value=""1500""/><ElementList>" &
            "<Element><xStart value=""0""/><xEnd value=""1000""/><Type value=""HIT-HP MVX-0807-20-100""/></Element>" &
            "<Element><xStart value=""1000""/><xEnd value=""1500""/><Type value=""HIT-HP MVX-0807-20-50""/></Element>" &
            "</ElementList></LayingSection>")))
        Dim saved = SavedPosition(results)

        Dim factory = DirectCast(New HitSelectionObjectFactoryFactory().CreateService(), IHitSelectionObjectFactory)
        Dim positions = factory.CreatePosElementList(saved)
        Dim automatic As Boolean = True
        Dim sections = factory.CreateLayingSectionList(saved, automatic)

        Dim sum = Assert.IsType(Of Hit2SumElements)(Assert.Single(positions))
        Assert.Equal("HIT-HP MVX-0807-20-100", sum.Type)
        Assert.Equal(4, sum.Count)
        Assert.False(automatic)
        Dim section = Assert.Single(sections)
        Assert.Equal(New Drawing.PointF(1500, 2000), section.Ende)
        Assert.Equal(1500, section.Length)
        Assert.Equal({"HIT-HP MVX-0807-20-100", "HIT-HP MVX-0807-20-50"}, section.ElementList.Select(Function(e) e.Type))
        Assert.Equal(1000, section.ElementList(1).xStart)
    End Sub

    <Fact>
    Public Sub SavedPositionsAreTotalledByTheirKind()
        ' An HP/SP type is a HIT2 total even where the main type says TA; a TA anchor gets its own
        ' total; an entry of no known kind keeps its place as Nothing.
        Dim saved = Node("<Position><Results><PositionsList>" &
                         "<Position><Type value=""HIT-SP ZVX-0807-20-100""/><MainType value=""TA""/></Position>" &
                         "<Position><Type value=""TA 2.5""/><MainType value=""TA""/><Count value=""2""/></Position>" &
                         "<Position><Type value=""BQ 10""/><MainType value=""BQ""/></Position>" &
                         "</PositionsList></Results></Position>")

        Dim positions = New HitSelectionObjectFactory().CreatePosElementList(saved)

        Assert.Equal(3, positions.Count)
        Assert.IsType(Of Hit2SumElements)(positions(0))
        Assert.Equal(2, Assert.IsType(Of TASumElements)(positions(1)).Count)
        Assert.Null(positions(2))
    End Sub

    <Fact>
    Public Sub SavedMomentAndShearRatiosAreRestored()
        ' M/V = 10/100 is under the 0.15 limit, so the reloaded element still fails the check.
        Dim results As New Results()
        results.PosElementList.Add(New Hit2SumElements(Node("<Position><Type value=""HIT-HP MVX-0807-20-100""/><MainType value=""MVX""/><Med_Ratio value=""-10""/><Ved_Ratio value=""100""/></Position>")))

        Dim sum = DirectCast(New HitSelectionObjectFactory().CreatePosElementList(SavedPosition(results))(0), Hit2SumElements)

        Assert.Equal({-10.0, 100.0, 0.15}, {sum.Med_Ratio, sum.Ved_Ratio, sum.LimitMedVedRatio})
        Assert.False(sum.IsMedVedRatioSuccess)
    End Sub

    Private Shared Function Position(cutting As EElementsCuttingWasteOptimization) As HitPosition
        Dim p As New HitPosition()
        p.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = cutting
        Return p
    End Function

    <Fact>
    Public Sub AnAreaThatTheStandardLengthsCloseIsCutWithoutInfills()
        Dim selection = LoadedSelection(Position(EElementsCuttingWasteOptimization.Endless))

        Dim variants = selection.GetHIT2CuttingVariants(2750, "x")

        Dim cut = Assert.Single(variants)
        Assert.Equal({1000.0, 1000.0, 500.0, 250.0}, cut.Select(Function(c) c.Length))
        Assert.All(cut, Sub(c) Assert.IsType(Of CutOptElement)(c))
    End Sub

    <Fact>
    Public Sub EveryCuttingVariantClosesTheAreaWithInfills()
        ' 2880 = 1000 + 1000 + 500 + 250 and 130 left for infills, which no variant leaves open.
        Dim selection = LoadedSelection(Position(EElementsCuttingWasteOptimization.Endless))

        Dim variants = selection.GetHIT2CuttingVariants(2880, "x")

        Assert.Equal(3, variants.Count)
        For Each cut In variants
            Assert.Equal(2880, cut.Sum(Function(c) c.Length), 6)
            Assert.Equal(4, cut.Where(Function(c) c.GetType() Is GetType(CutOptElement)).Count())
            Assert.All(cut.OfType(Of CutOptInfills)(), Sub(f) Assert.Equal(65, f.Length, 6))
        Next
    End Sub

    <Fact>
    Public Sub CustomFitLaysWholeMetresAndOneMoreToCut()
        Dim selection = LoadedSelection(Position(EElementsCuttingWasteOptimization.CustomFit))

        Dim cut = Assert.Single(selection.GetHIT2CuttingVariants(2300, "x"))

        Assert.Equal({1000.0, 1000.0, 1000.0}, cut.Select(Function(c) c.Length))
    End Sub

    ''' <summary>A cutting strategy whose validation allows every layout.</summary>
    Private Shared Function ValidatedStrategy(cutting As EElementsCuttingWasteOptimization) As HIT2CuttingOptimizationStrategy
        Dim validating As New Mock(Of IValidatingController)()
        validating.Setup(Function(v) v.ValidateCuttingVariant(It.IsAny(Of IList(Of ICuttingElement))())).Returns(True)
        Dim viewController As New Mock(Of IViewController)()
        viewController.As(Of IController)().SetupGet(Function(c) c.Model).Returns(Position(cutting))
        Dim container As New ServiceContainer()
        container.AddService(GetType(IViewController), viewController.Object)
        container.AddService(GetType(IValidatingController), validating.Object)
        Return New HIT2CuttingOptimizationStrategy(container)
    End Function

    <Fact>
    Public Sub AnExactFitThatTheFiltersRejectIsNoLayout()
        ' 2750 closes with 1000, 1000, 500 and 250 and no infill; the filter asks for an infill.
        Dim cut = ValidatedStrategy(EElementsCuttingWasteOptimization.Endless).GetElementList(2750, EElementsCuttingWasteOptimization.Endless, True, True, True, True, "x", {"F"})

        Assert.Null(cut)
    End Sub

    <Fact>
    Public Sub CustomFitFiltersItsElementsWithoutTheHTPiece()
        ' An HT at 1000 to 1200 of 2200 leaves two 1000s; the filter is the one a section with HT gets.
        Dim ht As New Mock(Of ISelectableHitElement)()
        ht.SetupGet(Function(e) e.xStart).Returns(1000)
        ht.SetupGet(Function(e) e.xEnd).Returns(1200)
        Dim strategy = ValidatedStrategy(EElementsCuttingWasteOptimization.CustomFit)
        strategy.HTElements = New List(Of ISelectableHitElement) From {ht.Object}
        strategy.Geo = New StartEndValue(0, 2200)

        Dim cut = strategy.GetElementList(2200, EElementsCuttingWasteOptimization.CustomFit, True, True, True, True, "x", {"^(F?E?)*\z"})

        Assert.Equal({1000.0, 200.0, 1000.0}, cut.Select(Function(c) c.Length))
        Assert.IsType(Of CutOptHT)(cut(1))
    End Sub

    <Fact>
    Public Sub ALoadBeyondTheCompressionZoneFailsTheCheck()
        ' 500 kNm/m, or 1000 kN/m of shear, is more than the compression bars can take.
        Dim calc As New ResistanceCalculation()

        calc.CalculationMVX("C25/30", "C25/30", EInsulatingWidth.HP, 1000, 200, 10, 4, 12, 500, 50, 50)
        Assert.True(calc.Beta > 1, $"MVX Beta {calc.Beta}")

        calc.CalculationMVXL("C25/30", "C25/30", EInsulatingWidth.HP, 1000, 200, 10, 12, 4, 8, 12, 45, 500, 50, 50)
        Assert.True(calc.Beta > 1, $"MVXL Beta {calc.Beta}")

        calc.CalculationZVX("C25/30", "C25/30", EInsulatingWidth.HP, 1000, 8, 4, 12, 45, 1000)
        Assert.True(calc.Beta > 1, $"ZVX Beta {calc.Beta}")
    End Sub

    <Fact>
    Public Sub ShearResistanceIsPerMetreWhateverTheSegmentLength()
        ' 2 compression and 10 slanted bars on 500 mm are the same per metre as 4 and 20 on 1000 mm.
        Dim metre As New ResistanceCalculation()
        metre.CalculationZVX("C25/30", "C25/30", EInsulatingWidth.SP, 1000, 20, 4, 12, 45, 100)
        Dim half As New ResistanceCalculation()
        half.CalculationZVX("C25/30", "C25/30", EInsulatingWidth.SP, 500, 10, 2, 12, 45, 100)

        Assert.InRange(half.VRd, metre.VRd - 0.5, metre.VRd + 0.5)
    End Sub

    ''' <summary>The HT and anchor steps of a geometry case's selection, in the order its multi-piece bearing runs them.</summary>
    Private Class SpecialElementSections
        Inherits CaseHIT2SelectionBase

        Public Sub New(container As IServiceProvider)
            MyBase.New(container)
        End Sub

        Public Function Build() As List(Of ILayingSection)
            CreateHTElements()
            CreateTAElements()
            CreateHTLayingSections()
            CreateTALayingSections()
            Return m_LayingSelectionList
        End Function
    End Class

    ''' <summary>The position with anchors at 1000 mm (x) and 600 mm (y), in a container whose catalogue has none.</summary>
    Private Shared Function WithAnchors(position As HitPosition) As ServiceContainer
        Dim anchors = position.SpecialElements.TransportAnchors
        anchors.TransportAnchors = True
        anchors.XTransportAnchorParts.Add(New TransportAnchorPart())
        anchors.XTransportAnchorParts(0).Margin(Linear.mm) = 1000
        anchors.YTransportAnchorParts.Add(New TransportAnchorPart())
        anchors.YTransportAnchorParts(0).Margin(Linear.mm) = 600
        Dim viewController As New Mock(Of IViewController)()
        viewController.As(Of IController)().SetupGet(Function(c) c.Model).Returns(position)
        Dim container As New ServiceContainer()
        container.AddService(GetType(IViewController), viewController.Object)
        container.AddService(GetType(IHitDataBase), New Mock(Of IHitDataBase)().Object)
        Return container
    End Function

    <Fact>
    Public Sub AFailedPlacementStillReservesASpanAtEachPartMargin()
        ' The catalogue has no HT element and no anchor, and no bearing section is listed: the HT
        ' parts at 400 mm (x) and 300 mm (y) each keep a 10 mm span about their margin, and the
        ' anchors at 1000 mm (x) and 600 mm (y) one of their 250 mm width.
        Dim position = ProjectFileTests.NewPosition("S1")
        position.Geometry.GeometryCase = "Case3"
        position.Bearing.GetComponentObject(Of HitBearingCase3)().Piece = BearingPieceType.Multipiece
        Dim ht = position.SpecialElements.HTElements
        ht.HTElements = True
        ht.XHTElementsParts.Add(New HTElementPart())
        ht.XHTElementsParts(0).Margin(Linear.mm) = 400
        ht.YHTElementsParts.Add(New HTElementPart())
        ht.YHTElementsParts(0).Margin(Linear.mm) = 300
        Dim container = WithAnchors(position)

        Dim sections = New SpecialElementSections(container).Build()

        Assert.Equal({"x", "y", "x", "y"}, sections.Select(Function(s) s.Direction))
        Assert.Equal({395.0F, 405.0F}, {sections(0).StartPoint.X, sections(0).EndPoint.X})
        Assert.Equal({295.0F, 305.0F}, {sections(1).StartPoint.Y, sections(1).EndPoint.Y})
        Assert.Equal({875.0F, 1125.0F}, {sections(2).StartPoint.X, sections(2).EndPoint.X})
        Assert.Equal({475.0F, 725.0F}, {sections(3).StartPoint.Y, sections(3).EndPoint.Y})
    End Sub

    ''' <summary>Case 5's own anchor steps.</summary>
    Private Class Case5AnchorSections
        Inherits Case5HIT2Selection

        Public Sub New(container As IServiceProvider)
            MyBase.New(container)
        End Sub

        Public Function Build() As List(Of ILayingSection)
            CreateTAElements()
            CreateTALayingSections()
            Return m_LayingSelectionList
        End Function
    End Class

    <Fact>
    Public Sub AFailedAnchorPlacementStillReservesItsSpanInCase5()
        ' No anchor in the catalogue and no bearing section listed: the anchors at 1000 mm (x) and
        ' 600 mm (y) each keep a span of their 250 mm width.
        Dim position = ProjectFileTests.NewPosition("S1")
        position.Geometry.GeometryCase = "Case5"
        position.Bearing.GetComponentObject(Of HitBearingCase5)().Piece = BearingPieceType.Multipiece
        Dim container = WithAnchors(position)

        Dim sections = New Case5AnchorSections(container).Build()

        Assert.Equal({"x", "y"}, sections.Select(Function(s) s.Direction))
        Assert.Equal({875.0F, 1125.0F}, {sections(0).StartPoint.X, sections(0).EndPoint.X})
        Assert.Equal({475.0F, 725.0F}, {sections(1).StartPoint.Y, sections(1).EndPoint.Y})
    End Sub
End Class
