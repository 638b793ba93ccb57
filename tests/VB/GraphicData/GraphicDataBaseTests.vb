Imports HIT.Contract
Imports HIT.Data.Elements.Factories
Imports HIT.Data.Graphic
Imports HIT.Services
Imports Moq
Imports SellaVia.Common

''' <summary>015's IHitGraphicDataBase from the Services config, drawing from HITGraphicElements.mdb.</summary>
<Collection("HitData")>
Public Class GraphicDataBaseTests

    Private ReadOnly m_graphicDataBase As IHitGraphicDataBase

    Public Sub New()
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' 025's IHitDataBase is not in the build: its stand-in decodes type names with 028's factory, as 025's does.
        Mock.Get(ApplicationServices.getSingletonService(Of IHitDataBase)()).SetupGet(Function(d) d.DataElementFactory).Returns(New StrictNameHitDataElementFactory())
        ApplicationServices.getSingletonService(Of IViewController)().Model = ProjectFileTests.NewPosition("G1")
        m_graphicDataBase = ApplicationServices.getSingletonService(Of IHitGraphicDataBase)()
    End Sub

    <Fact>
    Public Sub MvxElementGetsItsTensionBarsAndBracketsFromTheArrangementTables()
        Dim element As New Mock(Of IHit2Element)()
        element.SetupGet(Function(e) e.Type).Returns("HIT-HP MVX-0805-20-100-30")

        Dim graphic = m_graphicDataBase.GetGraphicElement(element.Object)

        Dim foam = DirectCast(graphic.Items(0), IPolystyrolFoam)
        Assert.Equal({1000.0, 80, 200}, {foam.Length, foam.Width, foam.Height})
        ' HITGraphicElements.sql: 8 bars of 12 mm per metre, 125 mm apart, the first 62.5 mm from the end.
        Dim bars = graphic.Items.OfType(Of ITensionBarList)().Single()
        Assert.Equal(8, bars.Count)
        Assert.Equal({62.5, 125.0}, {bars(0).PlanDelta.dx, bars(1).PlanDelta.dx})
        Assert.Equal(200 - 30 - 6, bars(0).CutOffset.y)
        Assert.Equal({665.0, 180, 665}, bars(0).Part.Cast(Of ITensionBarPartLength)().Select(Function(p) p.Length))
        ' Five brackets 200 mm apart, the first 100 mm from the end, every second one mirrored.
        Dim brackets = graphic.Items.OfType(Of IDSLs)().Single().DLSList
        Assert.Equal({100.0, 200, 200, 200, 200}, brackets.Select(Function(b) b.dxPoint.dx))
        Assert.Equal({False, True, False, True, False}, brackets.Select(Function(b) b.Mirrored))
        Assert.All(brackets, Sub(b) Assert.Equal(123.6, b.length))
    End Sub

    <Fact>
    Public Sub ElementGraphicDrawsTheTensionBarsAcrossTheJoint()
        Dim element As New Mock(Of IHit2Element)()
        element.SetupGet(Function(e) e.Type).Returns("HIT-HP MVX-0805-20-100-30")

        ' As 034's graphic service draws the element graphic of the 2D view.
        Dim picture = New HIT.Graphic.GraphicService().GetElementDetailGrapic(m_graphicDataBase.GetGraphicElement(element.Object), New SellaVia.ViewGraphic.vp_Viewport())

        ' HITGraphicElements.sql: each bar is 665 + 180 + 665 mm long, its middle part across the joint (y = 0).
        Dim parts = Descendants(picture).OfType(Of HIT.Graphic.TensionBarPartLength)().Select(Function(p) p.Bounds).ToList()
        Dim across = parts.Where(Function(b) b.Top < 0 AndAlso b.Bottom > 0).ToList()
        Assert.True(across.Count >= 8)
        Assert.All(across, Sub(b) Assert.Equal(180.0F, b.Height))
        Assert.Equal({-755.0F, 755.0F}, {parts.Min(Function(b) b.Top), parts.Max(Function(b) b.Bottom)})
    End Sub

    <Fact>
    Public Sub ElementGraphicFillsEachShearBarStripWhereTheStripWasMoved()
        Dim element As New Mock(Of IHit2Element)()
        element.SetupGet(Function(e) e.Type).Returns("HIT-HP ZDX-0600-20-100-30-08")
        Dim viewport = New SellaVia.ViewGraphic.vp_Viewport()
        Dim picture = New HIT.Graphic.GraphicService().GetElementDetailGrapic(m_graphicDataBase.GetGraphicElement(element.Object), viewport)

        ' The bars change material along their length; every bar is a moved copy of one bar picture of such strips.
        Dim strip = Descendants(picture).OfType(Of RENVAREX.Graphic.ShearReinforcementPlan)().Last()
        Using bmp As New System.Drawing.Bitmap(200, 200), g = System.Drawing.Graphics.FromImage(bmp)
            g.Clear(System.Drawing.Color.White)
            viewport.Size(0, 0, 200, 200, False)
            viewport.Reset() : viewport.Union(strip.Bounds) : viewport.SetScale()
            strip.Draw(g)
            Assert.NotEqual(System.Drawing.Color.White.ToArgb(), bmp.GetPixel(100, 100).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' A case 2 bearing made of parts, none with a height offset, and a type text without a width:
    ''' no offset width is found, so the OD bar outside the joint is 0 - 30 - 4 - 4 - 20 mm.
    ''' </summary>
    <Fact>
    Public Sub OdBarOfAMultipieceCase2BearingWithoutOffsetIsBuilt()
        Dim position = DirectCast(ApplicationServices.getSingletonService(Of IViewController)().Model, HIT.Project.HitPosition)
        position.Bearing.GetComponentObject(Of HIT.Project.HitBearingCase2)().Piece = HIT.Project.BearingPieceType.Multipiece

        Dim data As New TensionBarOuOdData(12, 500, "OD", 30, 30, ApplicationServices.GetInstance(), "HIT-HP MVX")

        Assert.Equal(-58.0, data.calculatedSstOutsideLength, 6)
    End Sub

    Friend Shared Function Descendants(picture As SellaVia.ViewGraphic.vp_PartPicture) As IEnumerable(Of Object)
        Return picture.Collection.SelectMany(Function(p) If(TypeOf p Is SellaVia.ViewGraphic.vp_PartPicture, {CObj(p)}.Concat(Descendants(DirectCast(p, SellaVia.ViewGraphic.vp_PartPicture))), {CObj(p)}))
    End Function

    <Fact>
    Public Sub HtTypeNameIsDecodedIntoItsFoamBody()
        Dim graphic = m_graphicDataBase.GetGraphicElement("HIT-SP HT4-16-035")

        Assert.IsType(Of HTGraphicElement)(graphic)
        Assert.Equal("HIT-SP HT4-16-035", graphic.BaseInfo.Type)
        Assert.Equal("HT", graphic.BaseInfo.Element.MainType)
        Dim foam = DirectCast(graphic.Items(0), IPolystyrolFoam)
        Assert.Equal({150.0, 120, 160}, {foam.Length, foam.Width, foam.Height})
    End Sub

    <Fact>
    Public Sub UnknownTypeNameGivesNoGraphic()
        Assert.Null(m_graphicDataBase.GetGraphicElement("HIT-HP XY-0805-20-100-30"))
    End Sub
End Class
