Namespace Services

    ''' <summary>A service that is looked up by its name as well.</summary>
    Public Interface INamedService
        Inherits Common.IService
    End Interface

    ''' <summary>A service that finishes its set-up once the container holds every service.</summary>
    Public Interface IDelayLoadService
        Sub OnContainerLoadFinished(container As IServiceProvider)
    End Interface

    ''' <summary>The service container of one runtime; it can open a nested runtime.</summary>
    Public Interface IApplicationService
        Inherits Common.IService, IServiceProvider, IDisposable
        Function CreateNewRuntime() As IApplicationService
    End Interface

    ''' <summary>The service that holds the data tree of the open document.</summary>
    Public Interface IDataElementService
        ReadOnly Property Root As Data.StructureData
    End Interface

End Namespace
