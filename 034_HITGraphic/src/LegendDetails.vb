' Behaves exactly like ElementDetails; the constructor only forwards the service provider, and the
' base class subscribes to the calculation and selection events.
Option Explicit On
Option Strict On
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports FentaVan.Extensions
Imports SellaVia.Core
Imports SellaVia.Data
Imports SellaVia.FEM
Imports SellaVia.Measurement

Public Class LegendDetails
    Inherits ElementDetails
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


End Class
