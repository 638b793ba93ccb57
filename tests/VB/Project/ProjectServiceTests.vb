Imports System.Globalization
Imports System.Xml.Linq
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports Moq
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement

<Collection("HitData")>
Public Class ProjectServiceTests

    <Fact>
    Public Sub DesignCodeServiceListsItsCodesAndTellsOfASwitch()
        ' This is the shared singleton service, so the code it is left with carries into later
        ' tests.
        Dim service = ApplicationServices.getSingletonService(Of IDesignCodeService)()
        Dim ids = service.AvailableCodes.Select(Function(c) c.ID).ToList()
        Assert.Contains("DIN 1045-1 HIT2", ids)
        Assert.Contains("SIA 262 HIT2", ids)
        Dim raised = 0
        Dim handler As DesignCodeChangedHandler = Sub(s, e) raised += 1
        AddHandler service.DesignCodeChanged, handler
        Try
            ' Switching to DIN first makes the SIA call a real switch, whatever code earlier tests
            ' left. The counter is then reset.
            service.SetCodeAsString("DIN 1045-1 HIT2")
            raised = 0
            service.SetCodeAsString("SIA 262 HIT2")
            Assert.Equal(1, raised)
            Assert.Equal("SIA 262 HIT2", service.Code.ID)
            ' The same code again is no switch.
            service.SetCodeAsString("SIA 262 HIT2")
            Assert.Equal(1, raised)
        Finally
            RemoveHandler service.DesignCodeChanged, handler
        End Try
    End Sub

    <Fact>
    Public Sub MeasurementServiceFormatsAValueInTheUnitSet()
        ' A fresh instance comes from the factory, so the unit changes below do not reach the
        ' application's singleton.
        Dim service = DirectCast(New HitMeasurementServiceFactory().CreateService(), IHitMeasurementService)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The invariant culture makes "." the decimal separator. The former culture is restored in
        ' Finally.
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Try
            service.SlabLinearUnit = Linear.cm
            ' Centimetres format B with two decimals and millimetres with one, so 1234.567 gives
            ' "1234.57" and "1234.6".
            Assert.Equal("1234.57", service.ValueToStringWithFormat(1234.567, EVarNameID.B))
            service.SlabLinearUnit = Linear.mm
            Assert.Equal("1234.6", service.ValueToStringWithFormat(1234.567, EVarNameID.B))
            ' Loads follow their own unit, not the slab's.
            Assert.Equal("2.5", service.ValueToStringWithFormat(2.5, EVarNameID.p))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Private Shared Function Element(type As String, articleNumber As String, count As Integer) As IHitSumElements
        Dim mock As New Mock(Of IHitSumElements)()
        mock.SetupGet(Function(e) e.Type).Returns(type)
        mock.SetupGet(Function(e) e.ArticleNumber).Returns(articleNumber)
        mock.SetupGet(Function(e) e.Count).Returns(count)
        Return mock.Object
    End Function

    <Fact>
    Public Sub MovexOrderTakesPositionCountTimesElementCount()
        Dim data = HitData.GetInstance()
        StructureComponent.SpecificationForNewPosition = ProjectFileTests.NewPosition("1")
        data.Clear()
        Dim a = ProjectFileTests.NewPosition("A")
        a.Count = 3
        a.Results.PosElementList.Add(Element("HIT-MVX", "4711", 4))
        a.Results.PosElementList.Add(Element("HIT-V", "4712", 1))
        data.RootComponent.Add(a)
        Dim b = ProjectFileTests.NewPosition("B")
        b.Count = 2
        b.Results.PosElementList.Add(Element("HIT-MVX", "4711", 5))
        data.AddComponent("Haus B").Add(b)

        ' The order holds one POSITION per project position, including B from the "Haus B"
        ' sub-component. Each ITEM Quantity is the position's Count times the element's Count.
        Dim order = XElement.Parse(ApplicationServices.getSingletonService(Of IMovexService)().GetXML())

        Dim quantities = order.Elements("POSITION").ToDictionary(Function(p) p.Attribute("Text").Value,
                                                                  Function(p) String.Join(" ", p.Elements("ITEM").Select(Function(i) i.Attribute("ArticleNumber").Value & "x" & i.Attribute("Quantity").Value)))
        ' A gives 3×4=12 for 4711 and 3×1=3 for 4712, and B gives 2×5=10. Position "1" from Clear
        ' has no elements, so its string is empty.
        Assert.Equal("", quantities("1"))
        Assert.Equal("4711x12 4712x3", quantities("A"))
        Assert.Equal("4711x10", quantities("B"))
    End Sub

End Class
