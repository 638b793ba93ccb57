Imports System.ComponentModel.Design
Imports System.Xml
Imports FentaVan.Extensions
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement

''' <summary>
''' Results per position as the program keeps them: 018's ResultController stores each calculation
''' on the view controller's working copy, and Apply position puts that copy into the project.
''' The services are the ribbon program's Services lines for the calculation and its selection.
''' </summary>
<Collection("HitData")>
Public Class PositionResultsTests

    Private Const ServicesSection As String =
        "<Services>" &
        "<service id='DesignCode' type='SellaVia.Common.IDesignCodeService, SellaVia' assembly='HITProject' implementationType='HIT.Project.HITDesignCodeFactory' />" &
        "<service id='MeasureUnit' type='SellaVia.Common.IMeasureUnitService, SellaVia' assembly='HITProject' implementationType='HIT.Project.HitMeasurementServiceFactory'><AdditionalRegistrations><x>HIT.Project.IHitMeasurementService, HITProject</x></AdditionalRegistrations></service>" &
        "<service id='TraceSwitch' type='SellaVia.Common.ITraceSwitch, SellaVia' assembly='HITProject' implementationType='HIT.Project.HITTraceSwitchFactory' />" &
        "<service id='ViewController' type='SellaVia.Common.IViewController, SellaVia' assembly='HITProject' implementationType='HIT.Project.ViewControllerFactory' />" &
        "<service id='HitDataBase' type='HIT.Contract.IHitDataBase, HIT.Contract' assembly='HITData' implementationType='HIT.Data.DataBaseFactory' />" &
        "<service id='TVName' type='HIT.Contract.ITVName, HIT.Contract' assembly='HITData' implementationType='HIT.Data.TVNameFactory' />" &
        "<service id='CustomElements' type='HIT.Contract.ICustomHit2ElementProviderService, HIT.Contract' assembly='HIT.Data.Custom' implementationType='HIT.Data.Custom.CustomHit2ElementProviderServiceFactory' />" &
        "<service id='Selection' type='HIT.Contract.IHitSelection, HIT.Contract' assembly='HITSelection' implementationType='HIT.Selection.SelectionFactory' />" &
        "<service id='Calculation' type='HIT.Contract.ICalculation, HIT.Contract' assembly='HITFEM' implementationType='HIT.FEM.FemCalculationFactory' />" &
        "<service id='Validating' type='HIT.Contract.IValidatingController, HIT.Contract' assembly='HITValidating' implementationType='HIT.Validating.ValidatingControllerFactory' />" &
        "</Services>"

    <Fact>
    Public Sub TwoAppliedPositionsKeepTheirOwnResultsInTheSavedFile()
        ' DatabaseDirectory points at the test output folder. CustomDatabaseDirectory gets a fresh
        ' temp path named by a GUID in "N" format (32 hex digits, no hyphens), so it is a folder
        ' that no earlier run has used.
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        ProgramProperties.CustomDatabaseDirectory = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' Touches the application's services first, whose view controller would take the locator.
        ApplicationServices.GetInstance()
        Dim section As New XmlDocument()
        section.LoadXml(ServicesSection)
        ' Create is given only the section node, with no parent or context. Every service below
        ' comes from this container, not from ApplicationServices, so the calculation, selection
        ' and view controller all work together here.
        Dim container = DirectCast(New ServiceContainerConfigHandler().Create(Nothing, Nothing, section.DocumentElement), IServiceContainer)
        Dim viewController = container.GetService(Of IViewController)()
        ' The result controller is started inside the Try and disposed in Finally before the
        ' container, so it stops before the services it uses are disposed.
        Dim results As New ResultController()
        Try
            ' The view controller is enabled and the result controller started before any position
            ' is added, so every addition and calculation below goes through them.
            viewController.Enabled = True
            results.Run()
            Dim data = HitData.GetInstance()
            ' The ribbon program's first position: ETA HIT2, case 2, C25/30.
            Dim first As New HitPosition()
            first.GeneralStatements.DesignCode = "ETA HIT2"
            first.Geometry.GeometryCase = "Case2"
            ' The concrete must come from the container's own design code service. First throws if
            ' that code has no concrete named "C25/30".
            Dim code = DirectCast(DirectCast(container.GetService(Of IDesignCodeService)(), HITDesignCode).GetCode("ETA HIT2"), DesignCode)
            first.GeneralStatements.Concrete = code.Concrete.First(Function(c) c.Name = "C25/30")
            first.GeneralStatements.ConcreteSlab = first.GeneralStatements.Concrete
            ' Clear builds the project's starting position from this specification. The position
            ' left by Clear is the one saved under Text "1".
            StructureComponent.SpecificationForNewPosition = first
            ' This makes the container's current code match the position's code before the first
            ' working copy is made.
            container.GetService(Of IDesignCodeService)().SetCodeAsString(first.GeneralStatements.DesignCode)
            ' Selecting a position calculates its working copy; Apply position adds the copy
            ' under its new name, as ApplyPositionCommand does.
            data.Clear()
            Dim model = DirectCast(viewController.Model, HitPosition)
            model.Text = "A"
            data.AddElement(model)
            ' Model is read again after AddElement. The test needs this to be a different object
            ' from the one added as A, because renaming it and changing its geometry must leave
            ' A's text and results alone.
            model = DirectCast(viewController.Model, HitPosition)
            model.Text = "B"
            ' This raises m of the case-2 slab geometry to 8.0 m before recalculating, so B is
            ' expected to need more elements than A.
            model.Geometry.GetComponentObject(Of Case2SlabGeometrie)()(Linear.m) = 8.0
            container.GetService(Of ICalculation)().Start()
            data.AddElement(model)
            ' Selecting A again leaves B's stored results in place. The saved file must still hold
            ' both positions' results separately.
            data.SelectedElement = data.CurrentComponentContains("A")
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".hit")
            data.Save(file)

            ' Each HIT_CALCULATION is keyed by its Text value. The value is the sum of the Count
            ' attributes of its PositionsList entries; for example, entries with 3 and 4 give 7.
            ' ToDictionary throws on a repeated name, so each of "1", "A" and "B" must be saved
            ' once.
            Dim counts = XDocument.Load(file).Descendants("HIT_CALCULATION").ToDictionary(
                Function(p) p.Element("Text").Attribute("value").Value,
                Function(p) p.Descendants("PositionsList").Elements("Position").Sum(Function(e) CInt(e.Element("Count").Attribute("value").Value)))
            Assert.Equal(0, counts("1"))
            ' A must have results, and fewer elements than B. For example, a B total of 10 lets A
            ' lie anywhere from 1 to 9.
            Assert.InRange(counts("A"), 1, counts("B") - 1)
        Finally
            results.Dispose()
            DirectCast(container, IDisposable).Dispose()
        End Try
    End Sub

End Class
