' Base for the enum filter singletons: subclasses fill _List and _defaultValue, and the view
' controller is fetched from the application services when each instance is built.
Imports SellaVia.Common
Imports HIT.Services

Public MustInherit Class EnumFilter(Of T)
    Protected _defaultValue As T
    Protected _List As New List(Of T)
    Protected _ViewController As IViewController = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IViewController)), IViewController)

    Public ReadOnly Property DefaultValue() As T
        Get
            Return _defaultValue
        End Get
    End Property

    Public MustOverride Function GetList() As List(Of T)

    ''' <summary>
    ''' Shared fields exist once per type argument, so each filter has its own instance slot and
    ''' mutex.
    ''' </summary>
    Protected Shared locEnumFilter As EnumFilter(Of T)
    Protected Shared ReadOnly locMutex As New System.Threading.Mutex()

End Class
