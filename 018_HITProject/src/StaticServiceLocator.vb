' Resolves services from the container stored by ViewController.OnContainerLoadFinished. While
' none is set, such as before loading or after ViewController disposal, it falls back to the
' application-wide singleton registry.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Services
Imports SellaVia.UserInfo
Imports SellaVia.Data
Imports SellaVia.Services

Public Module StaticServiceLocator
    Friend Property ServiceProvider As IServiceProvider

    Public Function GetService(Of T As Class)() As T
        If ReferenceEquals(ServiceProvider, Nothing) Then
            Return ApplicationServices.getSingletonService(Of T)()
        Else
            Return ServiceProvider.GetService(Of T)()
        End If
    End Function
End Module
