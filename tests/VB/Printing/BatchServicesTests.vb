Imports System.IO
Imports HIT.Contract

''' <summary>005's batch run: the services 007 loads from its App.config (HIT.Batch.exe.config), in a domain of its own.</summary>
Public Class BatchServicesTests

    <Fact>
    Public Sub ConfigCreatesThePrintingAndTheGraphicItsPagesAskFor()
        Dim setup As New AppDomainSetup() With {
            .ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
            .ConfigurationFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HIT.Batch.exe.config")}
        Dim domain = AppDomain.CreateDomain("005", Nothing, setup)
        Try
            domain.DoCallBack(AddressOf LoadServices)
            Assert.Equal("True True", domain.GetData("result"))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    Private Shared Sub LoadServices()
        ' The user's machine: 042's print options take the country from the culture's name.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Dim services = HIT.Services.ApplicationServices.GetInstance()
        AppDomain.CurrentDomain.SetData("result", $"{services.GetService(GetType(IPrinting)) IsNot Nothing} {services.GetService(GetType(IGraphicService)) IsNot Nothing}")
    End Sub
End Class
