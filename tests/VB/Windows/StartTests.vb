Imports System.Windows.Forms
Imports HIT.Windows

''' <summary>001's start: the splash screen Program.Main shows before the main window.</summary>
Public Class StartTests

    ''' <summary>With the licence unregistered, the splash offers the registration instead of Start, and closing it aborts the start.</summary>
    <Fact>
    Public Sub SplashScreenRefusesToStartWithAnUnregisteredLicence()
        Using splash As New frmSplashScreen()
            splash.Show()
            Application.DoEvents()
            Assert.False(splash.Controls.Find("StartButton", True).Single().Visible)
            Assert.True(splash.Controls.Find("RegistrationPanel", True).Single().Visible)
            splash.Close()
            Assert.True(splash.Aborted)
        End Using
    End Sub

End Class
