Imports System.ComponentModel.Design
Imports System.Configuration
Imports HIT.Contract
Imports HIT.Data
Imports FentaVan.Extensions
Imports Moq
Imports SellaVia.Common
Imports SellaVia.Measurement

''' <summary>The HitDataServices container for one test class; disposing it detaches its view controller from the shared project data again.</summary>
Public NotInheritable Class HitDataServicesFixture
    Implements IDisposable

    Public ReadOnly Property Container As IServiceContainer

    Public Sub New()
        ' HIT.mdb and the catalogue files are opened from <DatabaseDirectory>\Data, where the build writes them.
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' The user's own elements (027) open their files here when the container loads.
        ProgramProperties.CustomDatabaseDirectory = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Container = DirectCast(ConfigurationManager.GetSection("HitDataServices"), IServiceContainer)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DirectCast(Container, IDisposable).Dispose()
    End Sub
End Class

''' <summary>025's IHitDataBase and ITVName from the HitDataServices section (the program's Services entries), over the built catalogue.</summary>
<Collection("HitData")>
Public Class HitDataBaseTests
    Implements IClassFixture(Of HitDataServicesFixture)

    Private ReadOnly m_container As IServiceContainer
    Private ReadOnly m_dataBase As IHitDataBase

    Public Sub New(fixture As HitDataServicesFixture)
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        m_container = fixture.Container
        Dim viewController = m_container.GetService(Of IViewController)()
        viewController.Enabled = True
        viewController.Model = ProjectFileTests.NewPosition("D1")
        ' The program's design code, which the user's own elements follow.
        m_container.GetService(Of IDesignCodeService)().SetCodeAsString("DIN 1045-1 HIT2")
        m_dataBase = m_container.GetService(Of IHitDataBase)()
    End Sub

    ''' <summary>A hogging line load, as the selection hands it to the database: h 200 mm, cover 30 mm, 1 m long, HP; the shear from qMin to q.</summary>
    Private Function FindElements(m As Double, q As Double, Optional qMin As Double? = Nothing) As ISelectableHitElement
        Dim forces As New Hit2StaticForcesLine()
        forces.maxM.Value(LineMoment.kNm_m) = m
        forces.minM.Value(LineMoment.kNm_m) = m
        forces.assM_maxV.Value(LineMoment.kNm_m) = m
        forces.assM_minV.Value(LineMoment.kNm_m) = m
        forces.maxV.Value(Lineload.kN_m) = q
        forces.minV.Value(Lineload.kN_m) = If(qMin, q)
        forces.assV_maxM.Value(Lineload.kN_m) = q
        forces.assV_minM.Value(Lineload.kN_m) = q
        Dim args As New Mock(Of IHIT2DataArguments)()
        args.SetupGet(Function(a) a.h).Returns(200)
        args.SetupGet(Function(a) a.length).Returns(1000)
        args.SetupGet(Function(a) a.nomC).Returns(30)
        args.SetupGet(Function(a) a.cv).Returns(30)
        args.SetupGet(Function(a) a.InsulatingWidth).Returns(EInsulatingWidth.HP)
        args.SetupGet(Function(a) a.StaticForces).Returns(forces)
        args.SetupGet(Function(a) a.LoadFactor).Returns(1.0)
        args.SetupGet(Function(a) a.MaximumUtilization).Returns(1.0)
        args.SetupGet(Function(a) a.Direction).Returns("Y")
        args.SetupGet(Function(a) a.ExcludedElementTypes).Returns(New List(Of String)())
        args.SetupProperty(Function(a) a.WishElementHIT2Typs, New List(Of String)())
        Return m_dataBase.GetSelectableElement(args.Object)
    End Function

    <Fact>
    Public Sub DinFindsASelectableHit2ElementThatCarriesTheLoad()
        Dim found = FindElements(-20, 30)

        Assert.NotNull(found)
        Dim element = DirectCast(found.Element, IHit2Element)
        ' Catalogue.sql: the lightest MVX at 170 mm (200 less cover) in C20/25, 8 tension bars of 12 mm: MRd 46 kNm/m.
        Assert.Equal("HIT-HP MVX-0805-20-100-30", element.Type)
        ' The interaction between (-23, 79.2) and (-46, 39.6) on the load's ray m/v = 20/30, and the utilisation its real ratio.
        Assert.Equal(-36.8745, element.allow_Mminus, 4)
        Assert.Equal(Math.Round(20 / 36.8745, 4), element.utiliz_M, 4)
        Assert.Equal(Math.Round(30 / 55.3117, 4), element.utiliz_V, 4)
    End Sub

    <Fact>
    Public Sub AnOverloadedElementIsNotChosen()
        Dim found = FindElements(-46, 40)

        ' MVX 0805 carries 45.85 kNm/m on this ray (1.003) and DD 46 (1.0): only MVX 0905 stays, at its real ratio.
        Dim element = DirectCast(Assert.Single(found.ElementList), IHit2Element)
        Assert.Equal("HIT-HP MVX-0905-20-100-30", element.Type)
        Assert.Equal(Math.Round(46 / -element.allow_Mminus, 4), element.utiliz_M, 4)
        Assert.InRange(element.utiliz_M, 0.9, 0.99)
    End Sub

    <Fact>
    Public Sub ShearOnlyFindsZvx()
        Dim element = DirectCast(FindElements(0, 30).Element, IHit2Element)

        ' Catalogue.sql: ZVX 6 bars of 8 mm at 200 mm, C20/25: VRd 95 kN/m.
        Assert.Equal("HIT-HP ZVX-0600-20-100-30-08", element.Type)
        Assert.Equal(Math.Round(30 / 95, 4), element.utiliz_V, 4)
    End Sub

    <Fact>
    Public Sub ShearBothWaysWithoutMomentFindsZdx()
        ' The x-line of Case 3: no moment, the shear from -51.7 to 9.9 kN/m.
        Dim element = DirectCast(FindElements(0, 9.9, -51.7).Element, IHit2Element)

        Assert.Equal("HIT-HP ZDX-0600-20-100-30-08", element.Type)
        Assert.Equal(Math.Round(51.7 / 95, 4), element.utiliz_V, 4)
    End Sub

    <Fact>
    Public Sub AnOwnElementIsChosenForADemandOnlyItCovers()
        Dim repository = m_container.GetService(Of ICustomHit2ElementProviderService)().CurrentRepository
        Dim own As New HIT.Data.Custom.Elements.Hit2DataElement With {
            .MainType = "MV", .InsulatingWidth = EInsulatingWidth.HP, .Length = 1000, .Height = 200, .Tensionbars = 10, .CompoundShearBrackets = 6,
            .TensionbarDiameter = 12, .ShearbarDiameter = 8, .ConcreteCover = 30, .Concrete = "C20/25", .M1 = 60, .V1 = 80, .M2 = 70, .V2 = 50}
        repository.Add(own)
        Try
            ' Beyond every catalogue element at 200 mm (MVX 0905 carries 48.9 kNm/m on this ray).
            Dim element = DirectCast(FindElements(-50, 45).Element, IHit2Element)

            Assert.Equal("HIT-HP MV-1006-20-100-30-12", element.Type)
            Assert.Equal(Math.Round(50 / 60, 4), element.utiliz_M, 4)
        Finally
            repository.Remove(own)
        End Try
    End Sub

    <Fact>
    Public Sub AnOwnElementOfTheOtherInsulatingWidthIsNotOffered()
        Dim repository = m_container.GetService(Of ICustomHit2ElementProviderService)().CurrentRepository
        Dim own As New HIT.Data.Custom.Elements.Hit2DataElement With {
            .MainType = "MV", .InsulatingWidth = EInsulatingWidth.SP, .Length = 1000, .Height = 200, .Tensionbars = 10, .CompoundShearBrackets = 6,
            .TensionbarDiameter = 12, .ShearbarDiameter = 8, .ConcreteCover = 30, .Concrete = "C20/25", .M1 = 60, .V1 = 80, .M2 = 70, .V2 = 50}
        repository.Add(own)
        Try
            ' The demand is for HP; only this SP element would carry it.
            Dim found = FindElements(-50, 45)

            Assert.True(found Is Nothing OrElse found.ElementList.All(Function(e) Not DirectCast(e, IHit2Element).Type.StartsWith("HIT-SP")))
        Finally
            repository.Remove(own)
        End Try
    End Sub

    <Fact>
    Public Sub EveryElementTheSelectionOffersIsDrawnWithItsShearBars()
        Dim graphics = m_container.GetService(Of HIT.Data.Graphic.IHitGraphicDataBase)()
        ' Hogging with shear, shear only, and the shear both ways of Case 3's x-line: MVX, DD, ZVX and ZDX.
        For Each found In {FindElements(-20, 30), FindElements(0, 30), FindElements(0, 9.9, -51.7)}
            For Each element In found.ElementList
                Dim data = DirectCast(m_dataBase.DataElementFactory.GetElement(DirectCast(element, IHit2Element).Type), IHit2DataElement)

                Dim bars = graphics.GetGraphicElement(element).Items.OfType(Of IShearReinforcementList)().SingleOrDefault()

                ' HITGraphicElements.sql: every shear bar is anchorage, bend, inclined leg, bend, anchorage.
                If data.Shearbars > 0 Then Assert.All(bars, Sub(b) Assert.IsAssignableFrom(Of IShearReinforcementPartArc)(b.Part(1)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub LoadBeyondTheCatalogueFindsNoElement()
        Dim found = FindElements(-500, 30)

        Assert.True(found Is Nothing OrElse found.ElementList.Count = 0)
    End Sub

    <Fact>
    Public Sub PreCamberOfTheFoundElementComesFromTheCamberTable()
        Dim element = DirectCast(FindElements(-20, 30).Element, IHit2Element)

        Dim camber = m_dataBase.GetPreCamper(element, 2.0, -20)

        ' Catalogue.sql: 170 mm, HP, C20/25, 8 bars per metre: 0.39 per mille; times lk 2 m * 10 * |20 / (0.524 * 36.87)|.
        Assert.Equal(0.39 * 2 * 10 * 20 / (0.524 * -element.allow_Mminus), camber, 6)
    End Sub

    <Fact>
    Public Sub CantileverLengthFollowsSlabThicknessAndCover()
        ' 35 * 0.4 * (20 - 3 - 0.6), rounded.
        Assert.Equal(230.0, m_dataBase.GetLk(20, 3.0))
    End Sub

    <Fact>
    Public Sub TranslationNameIsReadFromTheCatalogue()
        Dim names = m_container.GetService(Of ITVName)()

        Assert.Equal("m_Rd", names.getName("MRd"))
        Assert.Equal("2", names.getIndex("VRd"))
        Assert.Equal("Unknown", names.getName("Unknown"))
    End Sub

    ''' <summary>Waits for the checksum as 045 does, by its CheckSumChanged event (Await pumps the WPF dispatcher, which Mono does not run).</summary>
    Private Shared Function WaitForCheckSum(provider As ICheckSumProvider) As String
        Using changed As New Threading.ManualResetEventSlim()
            AddHandler provider.CheckSumChanged, Sub(sender, e) changed.Set()
            Assert.True(changed.Wait(TimeSpan.FromSeconds(30)), "no checksum")
        End Using
        Return provider.CheckSum
    End Function

    <Fact>
    Public Sub ChecksumOfTheResistanceTableIsComputedAndStable()
        Dim first = WaitForCheckSum(m_dataBase.CheckSumProvider)

        Assert.Matches("^[0-9a-f]{32}$", first)
        ' A second provider over the same catalogue computes the same value.
        Dim again As New MD5ChecksumProvider()
        again.DataBase = m_dataBase
        Assert.Equal(first, WaitForCheckSum(again))
    End Sub

    <Fact>
    Public Sub UsResistanceOfAConcreteThatIsNoPsiNumberIsBeta9999()
        ' The US code reads the concrete as a strength in psi; a strength class such as C25/30 is none.
        Dim calc As New ResistanceCalculationHeightOffsetOD_US()

        calc.CalculationMV("C25/30", EInsulatingWidth.HP, 1000, 170, 8, 4, 12, 20, 30)
        Assert.Equal(9999, calc.Beta)
        calc.CalculationZVX("C25/30", EInsulatingWidth.HP, 1000, 200, 4, 4, 8, 45, 30)
        Assert.Equal(9999, calc.Beta)
    End Sub
End Class
