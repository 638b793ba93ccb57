' Obtains an ICaseSelection from a service provider the caller supplies.
Imports SellaVia.Container.ClassModuls

Public Interface ICaseSelectionFactory

    Function GetCaseSelection(ByVal serviceContainer As IServiceProvider) As ICaseSelection
End Interface
