' Holds one ValidatingKernel that is built lazily on first request, so every caller of this
' factory shares the same instance.
Imports SellaVia.Common
Imports SellaVia.Validating
Imports FentaVan.Extensions

Public Class ValidatingKernelFactory

    Private _ValidatingKernel As Lazy(Of ValidatingKernel)

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        serviceContainer.ThrowIfNull("serviceContainer")
        _ValidatingKernel = New Lazy(Of ValidatingKernel)(Function() New ValidatingKernel(serviceContainer))
    End Sub

    ''' <summary>
    ''' Gets the validating kernel-object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValidatingKernel() As IValidatingKernel
        ' Init runs before every return, not only at creation, so each call re-initialises the
        ' shared kernel.
        _ValidatingKernel.Value.Init()
        Return _ValidatingKernel.Value
    End Function
End Class
