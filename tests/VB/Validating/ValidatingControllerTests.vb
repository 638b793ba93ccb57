Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports Moq
Imports SellaVia.Common
Imports SellaVia.Measurement

''' <summary>025's IHitDataBase is not in the build: a database without a checksum provider whose cantilever table allows 3 m.</summary>
Public Class NoCheckSumDataBaseFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        ' GetLk returns 300.0 for any arguments; every other member of this loose mock returns its
        ' default value.
        Dim dataBase As New Mock(Of IHitDataBase)()
        dataBase.Setup(Function(d) d.GetLk(It.IsAny(Of Integer)(), It.IsAny(Of Double)())).Returns(300.0)
        Return dataBase.Object
    End Function
End Class

''' <summary>ICalculation has no implementation in the build: an idle one, which the view controller waits on when the selection changes.</summary>
Public Class IdleCalculationFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        ' A loose mock with no setups, so every member of the calculation returns its default
        ' value and does nothing.
        Return New Mock(Of ICalculation)().Object
    End Function
End Class

''' <summary>019's IHitSelection is not in the build: a selection that offers no cutting variants.</summary>
Public Class EmptySelectionFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Dim selection As New Mock(Of IHitSelection)()
        ' Any length and direction give a new empty list, so callers see no variant rather than
        ' Nothing.
        selection.Setup(Function(s) s.GetHIT2CuttingVariants(It.IsAny(Of Double)(), It.IsAny(Of String)())).Returns(New List(Of IList(Of ICuttingElement))())
        Return selection.Object
    End Function
End Class

''' <summary>045's validation as the program joins it: the IValidatingController of the Services section, attached to the view controller.</summary>
<Collection("HitData")>
Public Class ValidatingControllerTests

    Private ReadOnly m_viewController As IViewController
    Private ReadOnly m_validating As IValidatingController
    Private ReadOnly m_position As HitPosition

    Public Sub New()
        ' The range file is opened from <DatabaseDirectory>\Data, where the build writes HitValidating.mdb.
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Under "DIN 1045-1 HIT2" every position gets the cantilever-length warning; the ranges are the same for "SIA 262 HIT2".
        ApplicationServices.getSingletonService(Of IDesignCodeService)().SetCodeAsString("SIA 262 HIT2")
        ' The singletons are fetched only after the current code is set above.
        m_viewController = ApplicationServices.getSingletonService(Of IViewController)()
        m_viewController.Enabled = True
        m_validating = ApplicationServices.getSingletonService(Of IValidatingController)()
        ' The position's code is set before it becomes the Model, so its first validation already
        ' runs under the matching code.
        m_position = ProjectFileTests.NewPosition("V1")
        m_position.GeneralStatements.DesignCode = "SIA 262 HIT2"
        m_viewController.Model = m_position
    End Sub

    Private Function Message(id As String) As IValidatingMessage
        ' Nothing means the message is not in the list, which the tests read as the check having
        ' cleared.
        Return m_validating.MessageList.FirstOrDefault(Function(m) m.ID = id)
    End Function

    <Fact>
    Public Sub ElementHeightOutOfItsRangeIsAnErrorNamingTheProperty()
        Dim geometry = m_position.Geometry.GetComponentObject(Of hHitGeometry)()

        ' A fresh position must validate without error, so the later Error status comes from the
        ' height alone.
        Assert.Equal(Status.OK, m_validating.Status)

        ' HitValidating.sql: hHIT 160 to 250 mm for "SIA 262 HIT2", Case2.
        geometry.hHIT(Linear.mm) = 300
        ' 300 mm is above the 250 mm top of the range, so 20110 appears as an error whose token
        ' names the property, and the overall status follows it.
        Dim msg = Message("20110")
        Assert.NotNull(msg)
        Assert.Equal(Status.Error, msg.Status)
        Assert.Equal("hHitGeometry.hHit", msg.Token.PropertyChangedName)
        Assert.Contains("Elementhöhe", msg.Text)
        Assert.Equal(Status.Error, m_validating.Status)

        ' 200 mm lies inside 160 to 250, so the message goes and the status returns to OK.
        geometry.hHIT(Linear.mm) = 200
        Assert.Null(Message("20110"))
        Assert.Equal(Status.OK, m_validating.Status)
    End Sub

    <Fact>
    Public Sub ElementHigherThan280mmIsAnErrorUnderPLHIT2()
        ' Both the service's current code and the position's own code are switched, so the 280 mm
        ' cap of this code applies.
        ApplicationServices.getSingletonService(Of IDesignCodeService)().SetCodeAsString("PL HIT2")
        m_position.GeneralStatements.DesignCode = "PL HIT2"
        Dim geometry = m_position.Geometry.GetComponentObject(Of hHitGeometry)()

        ' 300 mm is over 280 and gives 20111; 250 mm is under it and clears it.
        geometry.hHIT(Linear.mm) = 300
        Dim msg = Message("20111")
        Assert.NotNull(msg)
        Assert.Equal(Status.Error, msg.Status)
        Assert.Contains("280", msg.Text)

        geometry.hHIT(Linear.mm) = 250
        Assert.Null(Message("20111"))
    End Sub

    <Fact>
    Public Sub Case6SpanLengthOfExactly500mmIsAllowed()
        m_position.Geometry.GeometryCase = "Case6"
        Dim slab = m_position.Geometry.GetComponentObject(Of Case6SlabGeometrie)()

        ' 499 mm raises 20220 and 500 mm clears it, so the 500 mm limit itself is allowed.
        slab.LSt(Linear.mm) = 499
        Assert.NotNull(Message("20220"))
        slab.LSt(Linear.mm) = 500
        Assert.Null(Message("20220"))
    End Sub

    <Fact>
    Public Sub HIT2BearingPartOfAtMost25cmIsListedUnlessItsClassIsExempt()
        Dim bearing = m_position.Bearing.GetComponentObject(Of HitBearingCase2)()
        bearing.Piece = BearingPieceType.Multipiece
        Dim shortPart As New BearingPart With {.ClassType = BearingClassType.C1}
        shortPart.l(Linear.mm) = 250
        Dim longPart As New BearingPart With {.ClassType = BearingClassType.C1}
        longPart.l(Linear.mm) = 400
        Dim exempt As New BearingPart With {.ClassType = BearingClassType.C6}
        exempt.l(Linear.mm) = 100
        ' The parts are listed as 400 mm, 100 mm of class C6, then 250 mm: only the third is
        ' flagged, so the text ends in ":3"; the C6 part is exempt though shorter.
        bearing.XBearingParts.Add(longPart)
        bearing.XBearingParts.Add(exempt)
        bearing.XBearingParts.Add(shortPart)

        Dim msg = Message("20370")
        Assert.NotNull(msg)
        Assert.EndsWith(":3", msg.Text.Replace(" ", ""))

        ' At 260 mm the part is over 25 cm and the list is empty, so no message remains.
        shortPart.l(Linear.mm) = 260
        Assert.Null(Message("20370"))
    End Sub

    <Fact>
    Public Sub UpwardOffsetOfAOnePieceBearingGivesTheOUODHint()
        Dim bearing = m_position.Bearing.GetComponentObject(Of HitBearingCase2)()
        ' A new bearing starts as one piece, which the hint needs.
        Assert.Equal(BearingPieceType.OnePiece, bearing.Piece)

        ' An upward offset on the one-piece bearing gives 120006, and removing the offset clears
        ' it.
        bearing.HeightOffsetParallelToX.OffsetType = HeightOffsetType.Upwards
        Assert.NotNull(Message("120006"))
        bearing.HeightOffsetParallelToX.OffsetType = HeightOffsetType.DontHeightOffset
        Assert.Null(Message("120006"))
    End Sub
    <Fact>
    Public Sub OffsetPartsOfATwoPieceBearingAreCheckedForWidthAndSupport()
        Dim bearing = m_position.Bearing.GetComponentObject(Of HitBearingCase2)()
        bearing.Piece = BearingPieceType.Multipiece
        Dim xPart As New BearingPart With {.ClassType = BearingClassType.C1}
        ' The part is in the bearing before its offset is set, so changing a listed part is what
        ' triggers the check; an upward offset 600 mm wide gives 90006.
        bearing.XBearingParts.Add(xPart)
        xPart.HeightOffsetType = HeightOffsetType.Upwards
        xPart.HeightOffsetWidth(Linear.mm) = 600
        Assert.NotNull(Message("90006"))

        ' Case3 has its own bearing object, and an upward Y part that is unsupported gives 120004.
        m_position.Geometry.GeometryCase = "Case3"
        Dim case3 = m_position.Bearing.GetComponentObject(Of HitBearingCase3)()
        case3.Piece = BearingPieceType.Multipiece
        Dim yPart As New BearingPart With {.ClassType = BearingClassType.C1, .HeightOffsetType = HeightOffsetType.Upwards}
        case3.YBearingParts.Add(yPart)
        yPart.Support = SupportType.Unsupported
        Assert.NotNull(Message("120004"))
    End Sub
End Class
