Imports System.Drawing
Imports System.IO
Imports HIT.Contract
Imports HIT.Graphic
Imports HIT.Project
Imports Moq
Imports SellaVia.Common
Imports SellaVia.Measurement

Namespace Graphic

    ''' <summary>
    ''' 034's 2D graphic as the program gets it: from a container of the graphic service (under the
    ''' application's services), on the position its view controller holds.
    ''' </summary>
    <Collection("HitData")>
    Public Class GeoGraphicTests
        Implements IClassFixture(Of HitDataServicesFixture)

        Private ReadOnly m_hitData As IServiceProvider

        Public Sub New(fixture As HitDataServicesFixture)
            m_hitData = fixture.Container
        End Sub

        ''' <summary>
        ''' A graphic container with a view controller of its own (enabled, as in the running
        ''' program) and its own selection, calculation and message sender, so the graphic stays
        ''' apart from the application's. The load labels take their names from 025's ITVName,
        ''' which reads the design code's database; unless given, a name stands for itself.
        ''' </summary>
        Private Shared Function NewContainer(position As HitPosition, Optional names As ITVName = Nothing, Optional calculation As ICalculation = Nothing) As ComponentModel.Design.IServiceContainer
            Dim container = New GraphicService().GetNewGraphicContainer()
            container.AddService(GetType(IViewController), New ViewController() With {.Model = position, .Enabled = True})
            container.AddService(GetType(IHitSelection), New Mock(Of IHitSelection)().Object)
            container.AddService(GetType(ICalculation), If(calculation, New Mock(Of ICalculation)().Object))
            container.AddService(GetType(IMessageSender), New Mock(Of IMessageSender)().Object)
            If names Is Nothing Then
                Dim same As New Mock(Of ITVName)()
                same.Setup(Function(n) n.getName(It.IsAny(Of String)())).Returns(Function(n As String) n)
                same.Setup(Function(n) n.getIndex(It.IsAny(Of String)())).Returns(String.Empty)
                names = same.Object
            End If
            container.AddService(GetType(ITVName), names)
            Return container
        End Function

        Private Shared Function GraphicOf(position As HitPosition, Optional names As ITVName = Nothing) As GeoGraphic
            Dim graphic = DirectCast(NewContainer(position, names).GetService(GetType(GeoGraphic)), GeoGraphic)
            graphic.InitPrinting("Geometry")
            Return graphic
        End Function

        Private Shared Function InkColumns(bmp As Bitmap, fromX As Integer, toX As Integer) As Integer
            Dim ink = 0
            For x = fromX To toX - 1
                For y = 0 To bmp.Height - 1
                    If bmp.GetPixel(x, y).ToArgb() <> Color.White.ToArgb() Then ink += 1 : Exit For
                Next
            Next
            Return ink
        End Function

        ''' <summary>The vertices (x, y) of the first polyline of a DXF file: the slab outline.</summary>
        Private Shared Function SlabOutline(file As String) As List(Of PointF)
            Dim lines = IO.File.ReadAllLines(file)
            Dim first = Array.IndexOf(lines, "POLYLINE")
            Dim points As New List(Of PointF)
            For i = first To Array.IndexOf(lines, "SEQEND", first)
                If lines(i) <> "VERTEX" Then Continue For
                Dim x = Array.IndexOf(lines, "10", i), y = Array.IndexOf(lines, "20", i)
                points.Add(New PointF(Single.Parse(lines(x + 1), Globalization.CultureInfo.InvariantCulture),
                                      Single.Parse(lines(y + 1), Globalization.CultureInfo.InvariantCulture)))
            Next
            Return points
        End Function

        <Fact>
        Public Sub GeoGraphicDrawsThePlanAndTheCutOfTheSlab()
            Dim graphic = GraphicOf(ProjectFileTests.NewPosition("G1"))
            Dim parts = graphic.Picture.Collection
            Dim plan = parts.OfType(Of GeoPlan)().Single()
            Dim cut = parts.OfType(Of GeoCutCollection)().Single()
            ' The default Case2 slab is 3.0 m wide (B) and 2.0 m long (L); the plan holds it with
            ' its dimension lines, and the cut stands to its right.
            Assert.InRange(plan.Bounds.Left, -0.5F, 0.0F)
            Assert.InRange(plan.Bounds.Right, 3.0F, 3.5F)
            Assert.True(plan.Bounds.Height >= 2.0F)
            Assert.True(cut.Bounds.Left > 3.0F AndAlso cut.Bounds.Width > 0)
            Using bmp = graphic.Picture.ToBitmap(400, 300)
                Dim planRight = CInt(400 * (plan.Bounds.Right - graphic.Picture.Bounds.Left) / graphic.Picture.Bounds.Width)
                Assert.True(InkColumns(bmp, 0, planRight) > planRight / 2)
                Assert.True(InkColumns(bmp, planRight + 5, 400) > 50)
            End Using
        End Sub

        <Fact>
        Public Sub Case3SectionBBStandsBesideThePlanAfterItsWallAndJoint()
            Dim position = ProjectFileTests.NewPosition("G8")
            position.Geometry.GeometryCase = "Case3"
            Dim cuts = GraphicOf(position).Picture.Collection.OfType(Of GeoCutCollection)().Single()
            ' B-B (the cut in y, after A-A) starts 2 m right of the 3 m wide slab, at its left wall: the
            ' one-piece bearing's slab begins after the 1.2 m wall and the 0.08 m joint.
            Dim slab = cuts.Collection.OfType(Of GeoCut)().Last().Collection.OfType(Of SellaVia.ViewGraphic.vp_Polygon)().First()
            Assert.Equal(3.0 + 2.0 + 1.2 + 0.08, slab.Point(0).X, 3)
        End Sub

        <Fact>
        Public Sub SectionLoadsStandOnTheSlabWithTheCaptionAboveThem()
            Dim cut = GraphicOf(ProjectFileTests.NewPosition("G9")).Picture.Collection.OfType(Of GeoCutCollection)().Single().Collection.OfType(Of GeoCut)().First()
            Dim slab = cut.Collection.OfType(Of SellaVia.ViewGraphic.vp_Polygon)().First()
            Dim loads = cut.Collection.OfType(Of LoadList2D)().Single().Bounds
            ' A-A: the load bars start at the slab's top and the caption sits above the last one.
            Assert.Equal(slab.Point(2).Y, loads.Top, 3)
            Assert.True(loads.Height > 0)
            Assert.True(cut.Collection.OfType(Of SellaVia.ViewGraphic.vp_Text)().Single().InsertPoint.Y > loads.Bottom)
        End Sub

        <Fact>
        Public Sub DxfHoldsTheSlabOutlineAndFollowsAChangedWidth()
            Dim position = ProjectFileTests.NewPosition("G2")
            Dim graphic = GraphicOf(position)
            Dim file = Path.GetTempFileName()
            Try
                graphic.Picture.DXF(file)
                ' Plain ANSI text: the file begins with the group code "0", without a byte-order mark.
                Assert.Equal(AscW("0"c), CInt(IO.File.ReadAllBytes(file)(0)))
                Assert.Equal({New PointF(0, 0), New PointF(3, 0), New PointF(3, 2), New PointF(0, 2)}, SlabOutline(file))
                ' A width entered in the model redraws the plan.
                position.Geometry.GetComponentObject(Of Case2SlabGeometrie)().B(Linear.cm) = 250
                graphic.Picture.DXF(file)
                Assert.Equal({New PointF(0, 0), New PointF(2.5F, 0), New PointF(2.5F, 2), New PointF(0, 2)}, SlabOutline(file))
            Finally
                IO.File.Delete(file)
            End Try
        End Sub

        <Fact>
        Public Sub SectionLoadLabelsReadTheNamesOfTheCatalogue()
            ' 025's name service over the design code's catalogue, as the program registers it.
            Dim viewController = DirectCast(m_hitData.GetService(GetType(IViewController)), IViewController)
            viewController.Enabled = True
            viewController.Model = ProjectFileTests.NewPosition("G4")
            Dim graphic = GraphicOf(ProjectFileTests.NewPosition("G4"), DirectCast(m_hitData.GetService(GetType(ITVName)), ITVName))
            Dim file = Path.GetTempFileName()
            Try
                ' As the ribbon's DXF export writes the graphic.
                graphic.InitPrinting(String.Empty)
                graphic.Picture.DXF(file)
                Dim lines = IO.File.ReadAllLines(file)
                ' The default Case2 section: slab, covering, live load, balustrade and edge moment, each labelled once.
                For Each name In {"gPL", "gBel", "p", "gGel", "mR"}
                    Assert.Single(lines, Function(l) l.StartsWith(name & " = "))
                Next
            Finally
                IO.File.Delete(file)
            End Try
        End Sub

        <Fact>
        Public Sub PrintAtScaleDrawsThePlanInItsTrueSize()
            Dim graphic = GraphicOf(ProjectFileTests.NewPosition("G5"))
            Dim printer As New SellaVia.Print_PHYSICAL() With {.Scale = 50}
            Using bmp As New Bitmap(1654, 1169)
                bmp.SetResolution(100, 100)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    graphic.Picture.Print(printer, g)
                End Using
                ' The plan is in metres: at 1:50 one metre is 20 mm on paper, 20 / 25.4 * 100 px at 100 dpi.
                Dim expected = graphic.Picture.Bounds.Width * 20 / 25.4 * 100
                Dim inked = Enumerable.Range(0, bmp.Width).Where(Function(x) InkColumns(bmp, x, x + 1) > 0).ToList()
                Assert.InRange(inked.Last() - inked.First(), 0.95 * expected, 1.02 * expected)
            End Using
        End Sub

        <Fact>
        Public Sub LoadCasesShowTheLoadsOfTheCalculatedPosition()
            Dim position = ProjectFileTests.NewPosition("G6")
            Dim calculation = FEM.CalculationTests.CalculationOf(position)
            Dim graphic = DirectCast(NewContainer(position, calculation:=calculation).GetService(GetType(FEMGraphic)), FEMGraphic)
            calculation.Start()

            graphic.ReactionAdapter.Selection = FemReactionController.SelectionType.LoadCases

            ' Load case 1 holds the area loads, labelled in the user's unit.
            Dim loads = GraphicDataBaseTests.Descendants(graphic.Picture).OfType(Of FEMLoads.DistributedLoad)().ToList()
            Assert.NotEmpty(loads)
            Assert.All(loads, Sub(l) Assert.EndsWith(" kN/m²", l.Text.ContentText))
        End Sub

        <Fact>
        Public Sub FemViewKeepsItsWorkStripsInsideTheTopPanelWhenWidened()
            Dim graphic = DirectCast(NewContainer(ProjectFileTests.NewPosition("G7")).GetService(GetType(FEMGraphic)), FEMGraphic)
            Using window = DirectCast(graphic.GraphicWindow, ViewFEM)
                window.Show()
                Global.System.Windows.Forms.Application.DoEvents()
                window.Width = 1900
                Global.System.Windows.Forms.Application.DoEvents()
                Dim top = window.Controls.OfType(Of Global.System.Windows.Forms.ToolStripContainer)().Single().TopToolStripPanel
                For Each name In {"WorkToolStrip", "WorkToolStrip2"}
                    Dim strip = top.Controls(name)
                    Assert.InRange(strip.Top + strip.Height \ 2, 0, top.Height)
                Next
            End Using
        End Sub

        <Fact>
        Public Sub FemViewOpensWithMinBesideMaxOnTheExtremeValues()
            Dim graphic = DirectCast(NewContainer(ProjectFileTests.NewPosition("G8")).GetService(GetType(FEMGraphic)), FEMGraphic)
            Using window = DirectCast(graphic.GraphicWindow, ViewFEM)
                window.Show()
                Global.System.Windows.Forms.Application.DoEvents()
                Dim strip = window.Controls.Find("WorkToolStrip", True).OfType(Of Global.System.Windows.Forms.ToolStrip)().Single()
                Assert.True(strip.Items("MaxToolStripButton").Available)
                Assert.True(strip.Items("MinToolStripButton").Available)
            End Using
        End Sub

        <Fact>
        Public Sub SupportReactionOpensOnTheLoadCaseOfTheController()
            Dim reaction As New FemReactionController() With {.LoadCasesCount = 3, .CombinationCount = 2}
            reaction.Selection = FemReactionController.SelectionType.LoadCases
            reaction.LoadCaseIndex = 2
            Using window As New Global.RENVAREX.Graphic.SupportReaction(reaction)
                window.Show()
                Global.System.Windows.Forms.Application.DoEvents()
                Assert.Equal(2, reaction.LoadCaseIndex)
            End Using
        End Sub

        <Fact>
        Public Sub BearingWidthEnteredInFeetSnapsToAMultipleOf250mm()
            Dim position = ProjectFileTests.NewPosition("G10")
            Dim part As New BearingPart()
            position.Bearing.GetComponent(Of HitBearingBase)().XBearingParts.Add(part)
            Dim container = NewContainer(position)
            ' The slab unit is inch; the graphic's own unit, chosen in its status bar, is feet.
            Dim units As New Mock(Of IHitMeasurementService)()
            units.SetupGet(Function(u) u.SlabLinearUnit).Returns(Linear.Inch)
            container.AddService(GetType(IHitMeasurementService), units.Object)
            DirectCast(container.GetService(GetType(Hit2DMeasurementController)), Hit2DMeasurementController).LinearUnit = Linear.Feet
            Dim edit = DirectCast(container.GetService(GetType(HIT2DEditController)), HIT2DEditController)
            DirectCast(container.GetService(GetType(IViewController)), IViewController).Refresh()
            edit.Init("Bearing_B", part.GetHashCode())
            ' 3.3 ft = 1005.84 mm, within an inch of 1000 mm (stored rounded in feet).
            Assert.True(edit.SetValue((3.3).ToString()))
            Assert.Equal(1000, part.l(Linear.mm), 0)
        End Sub

        <Fact>
        Public Sub GraphicContainerHoldsOneGraphicAndItsWindow()
            Dim position = ProjectFileTests.NewPosition("G3")
            Dim container = NewContainer(position)
            Dim graphic = DirectCast(container.GetService(GetType(GeoGraphic)), GeoGraphic)
            Assert.Same(graphic, container.GetService(GetType(GeoGraphic)))
            Assert.NotSame(graphic, NewContainer(position).GetService(GetType(GeoGraphic)))
            Assert.IsType(Of DxfExportController)(container.GetService(GetType(DxfExportController)))
            Using window = DirectCast(graphic.GraphicWindow, frmViewEdit)
                Assert.Same(graphic.Picture, window.Picture)
                Assert.Equal("Grafik", window.Text)
            End Using
        End Sub
    End Class

End Namespace
