Imports System.Threading
Imports System.Windows.Forms
Imports HIT.Windows

''' <summary>001's start as the user runs it: HIT.Windows.exe's entry point, Program.Main, the splash screen.</summary>
Public Class StartTests

    ''' <summary>With the licence unregistered, the splash offers the registration instead of Start; closing it ends the start before the main window.</summary>
    <Fact>
    Public Sub StartStopsAtTheRegistrationOfAnUnregisteredLicence()
        Dim start As New Thread(Sub() AppDomain.CurrentDomain.ExecuteAssembly(GetType(Program).Assembly.Location))
        start.SetApartmentState(ApartmentState.STA)
        start.Start()
        Dim splash As frmSplashScreen = Nothing
        For i As Integer = 1 To 300
            splash = Application.OpenForms.OfType(Of frmSplashScreen)().FirstOrDefault()
            If splash IsNot Nothing AndAlso splash.Visible Then Exit For
            Thread.Sleep(100)
        Next
        Assert.NotNull(splash)
        Assert.False(splash.Controls.Find("StartButton", True).Single().Visible)
        Assert.True(splash.Controls.Find("RegistrationPanel", True).Single().Visible)
        splash.Invoke(New MethodInvoker(AddressOf splash.Close))
        ' Program.Main returns at the aborted splash; had it gone on, Application.Run(frmMain) would keep the thread.
        Assert.True(start.Join(30000))
        Assert.True(splash.Aborted)
    End Sub

End Class
