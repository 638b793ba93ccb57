Namespace TestWriter.Contracts

    ''' <summary>Writes a unit test from the current position and its results.</summary>
    Public Interface ITestWriterStrategy
        Function GetTest() As String
    End Interface

    ''' <summary>The service that offers the test of the last calculation; WriteTest tells that a new one is ready.</summary>
    Public Interface ITestWriterService
        Inherits Common.IService, ITestWriterStrategy
        Event WriteTest As EventHandler
    End Interface

End Namespace
