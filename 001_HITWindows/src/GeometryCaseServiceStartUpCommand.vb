' Startup step that selects the geometry case named Case2 in the geometry-case service and copies
' that case's ID into the current position's geometry, so the service and the model agree.
Imports SellaVia.Common
Imports SellaVia.Services
Imports HIT.Project
Imports SellaVia
Imports SellaVia.Data
Imports HIT.Services
Imports HIT.Project.Contracts

Public Class GeometryCaseServiceStartUpCommand
    Implements IStartupCommand

    Public Sub Run(ParamArray args() As Object) Implements IStartupCommand.Run
        Dim geocaseservice As IGeometryCaseService
        geocaseservice = HIT.Services.ApplicationServices.getSingletonService(Of IGeometryCaseService)()
        Dim viewcontroller As IViewController
        viewcontroller = HIT.Services.ApplicationServices.getSingletonService(Of IViewController)()

        geocaseservice.SetGeometryCaseAsString("Case2")
        ' The ID is read back from the service after setting it by name, so the model gets the
        ' case the service resolved.
        DirectCast(viewcontroller.Model, HitPosition).Geometry.GeometryCase = geocaseservice.GeometryCase.ID
    End Sub
End Class
