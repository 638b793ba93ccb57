Imports System.Drawing
Imports System.Windows.Forms
Imports HIT.Project
Imports HIT.Windows
Imports SellaVia.Common
Imports SellaVia.Data
Imports HIT.Services

''' <summary>001's main window behind the licence check: the project explorer and the input form as frmMain joins them.</summary>
Public Class ClassicShellTests

    ''' <summary>frmMain docks the explorer into its panel, then hands it the data: from then on it is seen.</summary>
    <Fact>
    Public Sub TheExplorerDockedInThePanelShowsOnDisplay()
        Using host As New Form(), explorer As New frmProjectExplorer()
            frmMain.DockWinInControl(explorer, host)
            host.Show()
            explorer.Display(HitData.GetInstance())
            Assert.True(explorer.Visible)
        End Using
    End Sub

    ''' <summary>In the work area, the input form keeps Calculate and Receive position inside its visible part, below the tabs.</summary>
    <Fact>
    Public Sub TheInputFormsButtonsLieInsideTheVisibleForm()
        Using main As New frmMainInput(HitData.GetInstance()) With {.ClientSize = New Size(1000, 700)}
            main.Show()
            ' As frmMain's Load: the view controller hands the model to the views (the geometry forms keep it for later unit changes).
            ApplicationServices.getSingletonService(Of IViewController)().Refresh()
            Dim input = main.Controls.Find("frmInput", True).Single()
            Dim tabs = input.Controls.Find("TabControl1", True).Single()
            For Each name In {"CalculationButton", "ReceivePositionButton"}
                Dim button = input.Controls.Find(name, True).Single()
                Dim bounds = input.RectangleToClient(button.RectangleToScreen(button.ClientRectangle))
                Assert.True(button.Visible AndAlso input.ClientRectangle.Contains(bounds), name & " " & bounds.ToString())
                Assert.True(bounds.Top >= tabs.Bottom, name & " under the tabs")
            Next
        End Using
    End Sub

End Class
