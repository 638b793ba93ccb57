' Startup step that registers the default units on the data layer's unit element; it ignores its
' arguments.
Imports SellaVia.Common
Imports SellaVia.Contract
Imports SellaVia.Services
Imports HIT.Project
Imports HIT.Project.Contracts

Public Class StartupCommandInitUnits
    Implements IStartupCommand

    Public Sub Run(ParamArray args() As Object) Implements IStartupCommand.Run
        'Initialize units
        SellaVia.Data.UnitElement.AddDefaultUnits()

    End Sub
End Class
