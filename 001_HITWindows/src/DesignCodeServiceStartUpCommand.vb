' Startup step that picks the concrete grades for the current position from the active design
' code. The main concrete prefers the grade named C25/30 and otherwise takes the first grade; the
' slab concrete is always the first grade.
Imports SellaVia.Common
Imports SellaVia.Services
Imports HIT.Project
Imports System.Linq
Imports SellaVia
Imports SellaVia.Data
Imports HIT.Services
Imports HIT.Project.Contracts

Public Class DesignCodeServiceStartUpCommand
    Implements IStartupCommand

    Public Sub Run(ParamArray args() As Object) Implements IStartupCommand.Run
        Dim designcodeservice As IDesignCodeService
        designcodeservice = HIT.Services.ApplicationServices.getSingletonService(Of IDesignCodeService)()
        Dim viewcontroller As IViewController
        viewcontroller = HIT.Services.ApplicationServices.getSingletonService(Of IViewController)()
        Dim dc As DesignCode = DirectCast(designcodeservice.Code, DesignCode)
        Dim conc As Concrete = (From l In dc.Concrete
                               Where l.Name.Equals("C25/30")).FirstOrDefault
        ' With no C25/30 entry this falls back to index 0, so the design code must list at least
        ' one grade.
        If conc Is Nothing Then
            conc = dc.Concrete(0)
        End If
        DirectCast(viewcontroller.Model, HitPosition).GeneralStatements.Concrete = conc
        DirectCast(viewcontroller.Model, HitPosition).GeneralStatements.ConcreteSlab = dc.Concrete(0)
    End Sub
End Class
