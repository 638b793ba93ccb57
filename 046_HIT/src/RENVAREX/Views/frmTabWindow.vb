' Hosts the graphic service's geometry, FEM and 3D windows in tab pages and follows workplace
' changes to keep an editing view showing. The constructor gets the workplace manager and graphic
' service from the application service registry. Load docks whichever windows exist. The workplace
' handler added in the constructor is removed on Disposed.
Imports System.Windows.Forms
Imports SellaVia
Imports SellaVia.Common
Imports HIT.Contract
Imports RENVAREX.Views

Namespace RENVAREX.Views
Public Class frmTabWindow
    Dim Graphic As IGraphicWindows = Nothing
    ''' <summary>
    ''' Fetched through the IViewController service and cast to IWorkPlace; the constructor fetches
    ''' it again after InitializeComponent.
    ''' </summary>
    Dim _WorkPlaceManager As IWorkPlace = CType(HIT.Services.ApplicationServices.GetInstance.GetService(GetType(IViewController)), IWorkPlace)
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _WorkPlaceManager = CType(HIT.Services.ApplicationServices.GetInstance.GetService(GetType(IViewController)), IWorkPlace)
        ' The service may be missing, so both this subscription and the removal on Disposed check
        ' for Nothing first.
        If _WorkPlaceManager IsNot Nothing Then
            AddHandler _WorkPlaceManager.WorkPlaceChanged, AddressOf WorkPlace_WorkPlaceChanged
        End If

        Dim graphicService As IGraphicService = CType(HIT.Services.ApplicationServices.GetInstance().GetService(GetType(IGraphicService)), IGraphicService)

        If graphicService IsNot Nothing Then
            Me.Graphic = graphicService.GraphicWindows
        End If
    End Sub

    Private Sub frmTabWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Me.Graphic IsNot Nothing Then
            If Me.Graphic.GeoWindow IsNot Nothing Then
                HelpFunction.DockWinInControl(Me.Graphic.GeoWindow, TabControl1.TabPages("ViewEditTabPage"))
                Me.Graphic.GeoWindow.Show()
            End If
            If Me.Graphic.FEMWindow IsNot Nothing Then
                HelpFunction.DockWinInControl(Me.Graphic.FEMWindow, TabControl1.TabPages("ViewFEMTabPage"))
                Me.Graphic.FEMWindow.Show()
            End If
            If Me.Graphic.GeoWindow3D IsNot Nothing Then
                HelpFunction.DockWinInControl(Me.Graphic.GeoWindow3D, TabControl1.TabPages("View3DTabPage"))
                Me.Graphic.GeoWindow3D.Show()
            End If
        End If

        For Each Tabpage As TabPage In Me.TabControl1.TabPages
            Tabpage.BackColor = SystemColors.Control

        Next
    End Sub

    Private Sub frmTabWindow_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If _WorkPlaceManager IsNot Nothing Then
            RemoveHandler _WorkPlaceManager.WorkPlaceChanged, AddressOf WorkPlace_WorkPlaceChanged
        End If
    End Sub

    Private Sub WorkPlace_WorkPlaceChanged(sender As Object, e As EventArgs)
        Select Case _WorkPlaceManager.WorkPlace
            Case "Geometry", "Loads", "Bearing"
                ' Switches to the edit tab only when neither the edit nor the 3D tab is showing;
                ' for example, a change to Loads while on the FEM tab selects the edit tab.
                If TabControl1.SelectedIndex <> TabControl1.TabPages.IndexOf(ViewEditTabPage) And TabControl1.SelectedIndex <> TabControl1.TabPages.IndexOf(View3DTabPage) Then
                    TabControl1.SelectedIndex = TabControl1.TabPages.IndexOf(ViewEditTabPage)
                End If
        End Select
    End Sub
End Class
End Namespace
