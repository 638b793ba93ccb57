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
        m_dataBase = m_container.GetService(Of IHitDataBase)()
    End Sub

    ''' <summary>A hogging line load, as the selection hands it to the database: h 200 mm, cover 30 mm, 1 m long, HP.</summary>
    Private Function FindElements(m As Double, q As Double) As ISelectableHitElement
        Dim forces As New Hit2StaticForcesLine()
        forces.maxM.Value(LineMoment.kNm_m) = m
        forces.minM.Value(LineMoment.kNm_m) = m
        forces.assM_maxV.Value(LineMoment.kNm_m) = m
        forces.assM_minV.Value(LineMoment.kNm_m) = m
        forces.maxV.Value(Lineload.kN_m) = q
        forces.minV.Value(Lineload.kN_m) = q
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
        Assert.Equal(-46.0, element.allow_Mminus)
        Assert.True(element.utiliz_M < 1 AndAlso element.utiliz_V < 1)
        Assert.All(found.ElementList.Cast(Of IHit2Element)(), Sub(e) Assert.True(e.utiliz_M < 1.0))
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

        ' Catalogue.sql: 170 mm, HP, C20/25, 8 bars per metre: 0.39 per mille; times lk 2 m * 10 * |20 / (0.524 * 46)|.
        Assert.Equal(0.39 * 2 * 10 * 20 / (0.524 * 46), camber, 6)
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
End Class
