Namespace Common

    ''' <summary>A service of the container, known by its name.</summary>
    Public Interface IService
        ReadOnly Property Name As String
    End Interface

    ''' <summary>Creates a service; the container makes the factory through its parameterless constructor.</summary>
    Public Interface IServiceFactory
        Function CreateService() As IService
    End Interface

    ''' <summary>The container seen as a service table.</summary>
    Public Interface IApplicationServices
        Sub AddService(service As IService)
        Sub AddService(serviceType As Type)
        Function GetService(serviceType As Type) As IService
        Sub RemoveService(serviceType As Type)
    End Interface

    Public Interface ITraceSwitch
        Inherits IService
    End Interface

End Namespace
