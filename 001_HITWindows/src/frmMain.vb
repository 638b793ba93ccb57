' Main window of the application. It connects itself to shared services (view controller,
' calculation, printing, plus service, measurement units, database), builds its menus and tool
' strips on load, and docks the project explorer and the input views into a split container. File
' handling goes through a LoadSave helper that is given this form as its ILoadSave. Model property
' changes arrive through IView and switch the geometry case buttons and the input view.
' Calculation events drive the progress bar and enable the print commands. The constructor
' subscribes to events, Load builds the UI and loads data, FormClosing saves settings and stops
' plug-ins, and Disposed removes the subscriptions.
Imports SellaVia
Imports SellaVia.HelpFunction
Imports SellaVia.Data
Imports SellaVia.Common
Imports SellaVia.Log
Imports HIT.Services
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement
Imports System.IO
Imports System.ComponentModel
Imports System.Reflection
Imports System.Configuration

''' <summary>
''' Implements ILoadSave so the file helper can ask for the dirty state and run loads and saves, and
''' IView so the view controller can deliver model property changes to ModelPropertyChanged.
''' </summary>
Public Class frmMain
    Implements ILoadSave, IView
    Private AppService As IApplicationServices = ApplicationServices.GetInstance
    ''' <summary>
    ''' Shared project data. Its Changed flag is reset after every load, save, new document and the
    ''' end of initialization, so the unsaved-data question only reflects user edits.
    ''' </summary>
    Private WithEvents AppData As HIT.Project.HitData = HitData.GetInstance


    Private wProjectExplorer As New frmProjectExplorer
#Region "View's"
    ''' <summary>
    ''' Field initializers run in declaration order, so AppData must stay declared above this line
    ''' or the input form would receive Nothing.
    ''' </summary>
    Private wMainInput As New frmMainInput(AppData)
    ''' <summary>
    ''' Shown in place of wMainInput while the geometry case is Case7; GeometryCaseChanged swaps the
    ''' two.
    ''' </summary>
    Private wViewCase7 As New frmViewCase7
#End Region
    ''' <summary>
    ''' Stays Nothing while IsMBControled is true; the menu items and buttons that use it are
    ''' disabled in that mode by the constructor.
    ''' </summary>
    Private AppLoadSave As LoadSave
    Private ViewController As IViewController
    Private m_plusService As HIT.Contract.IPlusService

    Private mGeometryCase As IGeometryCaseService
    Private mDesignCode As IDesignCodeService

    Private _Calculation As HIT.Contract.ICalculation

#Region "UserEvents"
    Public Event InitializationFinalised(ByVal sender As Object, ByVal e As EventArgs)
#End Region

    Private _Printing As HIT.Contract.IPrinting
#Region "Trace"
    Private TSW As HITTraceSwitch
#End Region

    ''' <summary>
    ''' Filled from the configuration in LoadPlugIns; the position of each entry is stored as text
    ''' in the Tag of its Tools menu item.
    ''' </summary>
    Private PlugIns As List(Of PlugInProxy)
    ''' <summary>
    ''' Euiere den LinearUnitKontextMenu
    ''' </summary>
    ''' <remarks></remarks>
    Dim EditLinearUnit As MeasurementUnit(Of Linear) = Nothing
    ''' <summary>
    ''' Steuert die Rechnung
    ''' </summary>
    ''' <remarks></remarks>
    Private ResultController As IResultController = New HIT.Project.ResultController

    ''' <summary>
    ''' The setter removes the PropertyChanged handler from the old service before storing the new
    ''' one and adds it to the new one, so assigning Nothing in Disposed detaches the form.
    ''' </summary>
    Private Property PlusService As IPlusService
        Get
            Return m_plusService
        End Get
        Set(ByVal value As IPlusService)
            If PlusService IsNot Nothing Then
                RemoveHandler PlusService.PropertyChanged, AddressOf OnPlusServiceChanged
            End If
            m_plusService = value
            If PlusService IsNot Nothing Then
                AddHandler PlusService.PropertyChanged, AddressOf OnPlusServiceChanged
            End If
        End Set
    End Property

    ''' <summary>
    ''' Evaluated on each read from the global program mode; the constructor and Load read it once,
    ''' so the mode has to be fixed before the form is created.
    ''' </summary>
    Protected ReadOnly Property IsMBControled As Boolean
        Get
            Return HIT.Contract.ProgramProperties.ProgramMode = HIT.Contract.EProgramMode.MBControled
        End Get
    End Property

    ''' <summary>
    ''' The order here matters: the form attaches to the view controller, subscribes to the four
    ''' calculation events (removed again in frmMain_Disposed) and sets PlusService through its
    ''' property so the change handler is attached.
    ''' </summary>
    Sub New()
        InitializeComponent()

        ViewController = ApplicationServices.GetInstance().GetService(GetType(IViewController))
        ' Registers this form as a view; FormClosing detaches it when the close is not cancelled.
        ViewController.Attach(Me)

        TSW = ApplicationServices.GetInstance().GetService(GetType(ITraceSwitch))


        _Calculation = ApplicationServices.GetInstance().GetService(GetType(HIT.Contract.ICalculation))
        ' The calculation service may be missing; the handlers are only added when it exists.
        If _Calculation IsNot Nothing Then
            AddHandler _Calculation.Cleared, AddressOf Me.Calculation_CalculatinCleared
            AddHandler _Calculation.Started, AddressOf Me.Calculation_CalculatinStarted
            AddHandler _Calculation.Calculated, AddressOf Me.Calculation_IsCalculated
            AddHandler _Calculation.ProgressChanged, AddressOf Me.Calculation_ProgressChanged
        End If

        Me.PlusService = HIT.Services.ApplicationServices.getSingletonService(Of IPlusService)

        ' In this mode, file handling, parts list, tender specification, geometry case choice, the
        ' View menu and the design code label are disabled. The valdeVik service loads and saves
        ' instead, and AppLoadSave is created only outside this mode, in frmMain_Load.
        Me.NewToolStripMenuItem.Enabled = Not Me.IsMBControled
        Me.OpenToolStripMenuItem.Enabled = Not Me.IsMBControled
        Me.SaveAsToolStripMenuItem.Enabled = Not Me.IsMBControled
        Me.PartsListToolStripMenuItem.Enabled = Not Me.IsMBControled
        Me.TenderSpecificationToolStripMenuItem.Enabled = Not Me.IsMBControled

        ' VB And/Or evaluate both sides. Example: outside the mode, environment not "Local" but
        ' StartWithoutRemoteProtocol true gives True Or True, so registration is enabled.
        Me.RegistrationToolStripMenuItem.Enabled = (Not Me.IsMBControled) And (Environments.GetTypeOfRuntimeEnvironment = "Local" Or HIT.Contract.ProgramProperties.StartWithoutRemoteProtocol)

        Me.NewToolStripButton.Enabled = Not Me.IsMBControled
        Me.OpenToolStripButton.Enabled = Not Me.IsMBControled
        Me.SaveToolStripButton.Enabled = Not Me.IsMBControled
        Me.PartListToolStripButton.Enabled = Not Me.IsMBControled
        Me.TenderSpecificationToolStripButton.Enabled = Not Me.IsMBControled
        Me.GeomtrieCaseToolStrip.Enabled = Not Me.IsMBControled
        Me.ViewToolStripMenuItem.Enabled = Not Me.IsMBControled
        Me.DesinCodeToolStripStatus.Enabled = Not Me.IsMBControled


        ' May be Nothing; every print handler checks it before use.
        _Printing = ApplicationServices.GetInstance().GetService(GetType(HIT.Contract.IPrinting))

    End Sub


    ''' <summary>
    ''' Turns a form into a borderless child that fills the container. TopLevel must be False before
    ''' the form is added to Controls, because Windows Forms refuses to add a top-level form as a
    ''' child control.
    ''' </summary>
    Public Shared Sub DockWinInControl(ByVal wForm As Form, ByVal Cont As Control)

        wForm.FormBorderStyle = FormBorderStyle.None

        wForm.TopLevel = False
        wForm.Dock = DockStyle.Fill

        Cont.Controls.Add(wForm)

    End Sub
#Region "Settings"
    ''' <summary>
    ''' Each value falls back to the current position or size when the key is missing from the
    ''' settings.
    ''' </summary>
    Private Sub LoadSettings()
        Me.Left = CInt(Setting.GetValue("MainForm", "Left", Me.Left))
        Me.Top = CInt(Setting.GetValue("MainForm", "Top", Me.Top))
        Me.Height = CInt(Setting.GetValue("MainForm", "Height", MyBase.Size.Height))
        Me.Width = CInt(Setting.GetValue("MainForm", "Width", MyBase.Size.Width))
    End Sub

    ''' <summary>
    ''' Bounds are stored only in Normal state, so a maximized close keeps the last normal bounds.
    ''' WindowState is not stored when minimized, so the previously saved state survives.
    ''' Setting.Save persists all values.
    ''' </summary>
    Private Sub SaveSettings()
        If MyBase.WindowState = FormWindowState.Normal Then
            Setting.SetValue("MainForm", "Left", Me.Left.ToString)
            Setting.SetValue("MainForm", "Top", Me.Top.ToString)
            Setting.SetValue("MainForm", "Height", Me.Height.ToString)
            Setting.SetValue("MainForm", "Width", Me.Width.ToString)
        End If
        If MyBase.WindowState <> FormWindowState.Minimized Then
            Setting.SetValue("MainForm", "WindowState", MyBase.WindowState.ToString)
        End If

        Setting.SetValue("MainForm", "Splitter_V", Me.SplitContainer1.SplitterDistance.ToString)

        Setting.Save()
    End Sub
#End Region
    ' Initialise toolbar
    Private Sub InitGeometryCaseToolBar()

        ' The designer buttons are dropped and rebuilt in the order of AvailableCases.
        Me.GeomtrieCaseToolStrip.Items.Clear()

        Dim wImage As Image = Nothing


        ' Each available case gets one button, in the order of AvailableCases; DesignCodeChanged
        ' relies on this order to map button index to case index.
        For iCase As Integer = 0 To Me.mGeometryCase.AvailableCases.Count - 1
            '
            '   Geometry - Case image into ToolStrip
            '
            Select Case mGeometryCase.AvailableCases(iCase).ID
                Case "Case1_1"
                    wImage = Me.GeometryCaseImageList.Images.Item(0)
                Case "Case1_2"
                    wImage = Me.GeometryCaseImageList.Images.Item(1)
                Case "Case2"
                    wImage = Me.GeometryCaseImageList.Images.Item(2)
                Case "Case3"
                    wImage = Me.GeometryCaseImageList.Images.Item(3)
                Case "Case4"
                    wImage = Me.GeometryCaseImageList.Images.Item(4)
                Case "Case5"
                    wImage = Me.GeometryCaseImageList.Images.Item(5)
                Case "Case6"
                    wImage = Me.GeometryCaseImageList.Images.Item(6)
                Case "Case7"
                    wImage = Me.GeometryCaseImageList.Images.Item(7)
            End Select

            ' Text comes from the CaseText format resource. The Tag holds the case ID, which the
            ' click handler and GeometryCaseChanged read back; the tooltip key is the ID plus
            ' "ToolTip", for example "Case3ToolTip".
            Dim wToolStripButton As New ToolStripButton(String.Format(My.Resources.InputResources.CaseText, Me.mGeometryCase.AvailableCases.Item(iCase).ToString), wImage)
            wToolStripButton.CheckOnClick = True
            wToolStripButton.Tag = Me.mGeometryCase.AvailableCases.Item(iCase).ID
            wToolStripButton.ToolTipText = My.Resources.InputResourcesAdvanced.GetString(String.Format("{0}ToolTip", mGeometryCase.AvailableCases(iCase).ID))
            Me.GeomtrieCaseToolStrip.Items.Add(wToolStripButton)
        Next

    End Sub

    ''' <summary>
    ''' Builds the title from a leading space and the product name, adding the file name without
    ''' folder when the current file exists. Example: FileName "D:\Jobs\slab.hit" existing gives "
    ''' &lt;product&gt;, slab.hit"; an empty or missing file gives only the product name.
    ''' </summary>
    Private Sub SetWindowText()
        Me.Text = " " & HITGlobal.ProductName()
        If AppLoadSave IsNot Nothing AndAlso AppLoadSave.FileName.Length > 0 Then
            Dim wFileInfo As New FileInfo(AppLoadSave.FileName)
            If wFileInfo.Exists Then
                Me.Text += ", " & wFileInfo.Name
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the "PlugIns" configuration section as a list of proxies and puts one Tools menu entry
    ''' per plug-in at the top. The items already in the menu are moved below a separator. Example:
    ''' two plug-ins and existing items X and Y give P0, P1, separator, X, Y.
    ''' </summary>
    Private Sub LoadPlugIns()
        PlugIns = DirectCast(ConfigurationManager.GetSection("PlugIns"), List(Of PlugInProxy))
        If PlugIns IsNot Nothing Then

            Dim wResourceManager As New Resources.ResourceManager("HIT.Windows.SplashScreen", GetType(frmSplashScreen).Assembly)
            If PlugIns.Count > 0 Then
                With Me.ToolsToolStripMenuItem
                    Dim wList As New List(Of ToolStripItem)

                    ' Index 0 is taken each time because removing an item shifts the rest down;
                    ' the removed items keep their order in wList.
                    While .DropDownItems.Count > 0
                        wList.Add(.DropDownItems(0))
                        .DropDownItems.Remove(.DropDownItems(0))
                    End While

                    For iPlugIn As Integer = 0 To PlugIns.Count - 1
                        ' The label is looked up in the resources under the plug-in name, and the
                        ' plain name is used when no resource exists.
                        Dim wText As String = My.Resources.Resources.ResourceManager.GetString(PlugIns(iPlugIn).Name)
                        If wText Is Nothing Then wText = PlugIns(iPlugIn).Name
                        Dim wToolStripMenuItem As New ToolStripMenuItem(wText, Nothing, AddressOf PlugInMenu_Click)
                        ' The index is stored as text and parsed back in PlugInMenu_Click.
                        wToolStripMenuItem.Tag = iPlugIn.ToString
                        wToolStripMenuItem.Image = PlugIns(iPlugIn).Image
                        .DropDownItems.Add(wToolStripMenuItem)
                    Next
                    If wList.Count > 0 Then
                        .DropDownItems.Add(New ToolStripSeparator)
                        For iToolStripItem As Integer = 0 To wList.Count - 1
                            .DropDownItems.Add(wList(iToolStripItem))
                        Next
                        wList.Clear()
                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Activates the plug-in whose index is in the clicked item's Tag, passing the application
    ''' services. Any exception is written to the log together with the current model's data XML and
    ''' not rethrown.
    ''' </summary>
    Private Sub PlugInMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim cmdIndex As Integer
            If Integer.TryParse(DirectCast(sender, ToolStripMenuItem).Tag.ToString, cmdIndex) Then
                PlugIns(cmdIndex).PlugIn.Activate(ApplicationServices.GetInstance)
            End If
        Catch ex As Exception
            Dim wDataElementService As SellaVia.Services.IDataElementService = ApplicationServices.getSingletonService(Of SellaVia.Services.IDataElementService)()
            Dim wModel As HitPosition = DirectCast(DirectCast(ApplicationServices.GetInstance().GetService(GetType(IViewController)), Common.IViewController).Model, HitPosition)
            LogWriter.Write(ELogType.Error, ex, wDataElementService.Root.GetDataXML(wModel))
        End Try
    End Sub


#Region "ILoadSave"
#Region "Events"
    ''' <summary>
    ''' Raised at the end of frmMain_Load, before any restoration, command-line or service file is
    ''' loaded.
    ''' </summary>
    Protected Sub OnInitializationFinalised()
        RaiseEvent InitializationFinalised(Me, EventArgs.Empty)
    End Sub
#End Region
    ''' <summary>
    ''' Lets the file helper decide whether to ask about unsaved changes.
    ''' </summary>
    Public Function DataChanged() As Boolean Implements ILoadSave.DataChanged
        Return AppData.Changed
    End Function
    ''' <summary>
    ''' An empty name makes the private overload load from AppLoadSave.FileName.
    ''' </summary>
    Public Function LoadFile() As Boolean Implements ILoadSave.LoadFile
        Return Me.LoadFile(String.Empty)
    End Function

    ''' <summary>
    ''' The view controller is disabled and its model detached during loading, so views do not react
    ''' to half-loaded data. When the load assigns no model, the previous one is put back and also
    ''' used as the specification for new positions.
    ''' </summary>
    Private Function LoadFile(ByVal restorationFileName As String) As Boolean

        Me.Cursor = Cursors.WaitCursor

        Dim wViewController As IViewController = ApplicationServices.GetInstance().GetService(GetType(IViewController))
        wViewController.Enabled = False

        Dim wTempModel As SellaVia.Common.IModel = wViewController.Model
        wViewController.Model = Nothing


        ' A restoration file is loaded and the file name then cleared, so the title shows no file
        ' and the restored data is not linked to the restoration file.
        If restorationFileName.Length > 0 Then
            AppData.LoadRestoration(restorationFileName)
            AppLoadSave.FileName = String.Empty
        Else
            AppData.Load(AppLoadSave.FileName)
        End If

        If wViewController.Model Is Nothing Then
            wViewController.Model = wTempModel
            StructureComponent.SpecificationForNewPosition = wTempModel
        End If


        wViewController.Enabled = True
        wViewController.Refresh()
        wProjectExplorer.Refresh()

        ' Cleared after loading so freshly loaded data counts as unmodified.
        AppData.Changed = False

        ' A new calculation is started for the loaded data; its events update the progress bar and
        ' print commands.
        CType(Services.ApplicationServices.GetInstance.GetService(GetType(HIT.Contract.ICalculation)), HIT.Contract.ICalculation).Start()

        Me.SetWindowText()
        Me.Cursor = Cursors.Default

    End Function
    ''' <summary>
    ''' Writes to the name the file helper currently holds, then updates the title and clears the
    ''' dirty flag.
    ''' </summary>
    Public Function SaveFile() As Boolean Implements SellaVia.ILoadSave.SaveFile
        Me.Cursor = Cursors.WaitCursor
        AppData.Save(AppLoadSave.FileName)
        Me.SetWindowText()
        AppData.Changed = False
        Me.Cursor = Cursors.Default
    End Function
#End Region

#Region "Measurement units"
    ''' <summary>
    ''' Adds one menu item per linear unit symbol, all sharing LinearMeasureToolStripMenuItem_Click,
    ''' subscribes to unit changes (removed in frmMain_Disposed) and shows the current slab and main
    ''' units in the status labels.
    ''' </summary>
    Private Sub InitMeasureContextMenus()
        For Each wUnitSymbole As String In MeasurementUnit(Of Linear).GetUnitSymbols
            Me.LinearMeasureContextMenuStrip.Items.Add(New ToolStripMenuItem(wUnitSymbole, Nothing, AddressOf LinearMeasureToolStripMenuItem_Click))

        Next
        Dim wMeasurementService As IHitMeasurementService _
            = ApplicationServices.getSingletonService(Of IMeasureUnitService)
        If wMeasurementService IsNot Nothing Then
            AddHandler wMeasurementService.MeasureUnitChanged, AddressOf AppMeasureUnit_MeasureUnitChanged
        End If
        Me.SlabLinearUnitToolStripStatusLabel.Text = DirectCast(wMeasurementService.SlabLinearUnit, MeasurementUnit).Symbol

        Me.MainLinearUnitToolStripStatusLabel.Text = DirectCast(wMeasurementService.MainLinearUnit, MeasurementUnit).Symbol

    End Sub
#End Region

#Region "Event's"
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Cursor = Cursors.WaitCursor

        ' The plus controls show only when the service exists and is unlocked;
        ' OnPlusServiceChanged updates the checkbox and button later.
        Me.ToolStripPlusCheckBox.Visible = Me.PlusService IsNot Nothing AndAlso Me.PlusService.IsUnlock
        Me.ToolStripPlusButton.Visible = Me.ToolStripPlusCheckBox.Visible
        Me.ToolStripSeparator10.Visible = Me.ToolStripPlusCheckBox.Visible

        ' Removed again in frmMain_Disposed.
        Dim hitDataBase As HIT.Contract.IHitDataBase = HIT.Services.ApplicationServices.getSingletonService(Of HIT.Contract.IHitDataBase)
        If hitDataBase IsNot Nothing Then
            AddHandler hitDataBase.PropertyChanged, AddressOf Me.hitDataBase_PropertyChanged
        End If

        LoadPlugIns()
        ' The relative path is resolved against the current working directory; File.Delete does
        ' not throw when the file is absent.
        File.Delete("HitLog.txt")
        System.Diagnostics.Trace.WriteLineIf(TSW.TraceInfo, "Programmstart")

        ' Disabled during setup and enabled again after the services and tool strips are ready.
        DirectCast(ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController).Enabled = False

        ' Each strip is placed 3 pixels right of the previous one at y = 24. Example:
        ' MainToolStrip width 300 puts the geometry strip at x = 303; with a geometry width of 200
        ' the views strip goes to 303 + 200 + 3 = 506.
        Me.MenuStrip1.Location = New Point(0, 0)
        Me.MainToolStrip.Location = New Point(3, 24)
        Me.GeomtrieCaseToolStrip.Location = New Point(Me.MainToolStrip.Width + 3, 24)
        Me.ViewsToolStrip.Location = New Point(Me.GeomtrieCaseToolStrip.Left + Me.GeomtrieCaseToolStrip.Width + 3, 24)

        ' Position and size are restored before the window state, so a restored Maximized state
        ' still keeps the saved normal bounds.
        Me.LoadSettings()

        If Not Me.IsMBControled Then
            ' The helper receives this form as its ILoadSave plus the File and Print menu items;
            ' only .hit files are offered.
            AppLoadSave = New LoadSave(Me, Me.FileToolStripMenuItem, Me.PrintToolStripMenuItem)
            AppLoadSave.Filter = "HIT (*.hit)|*.hit"
        End If

        ' The project explorer panel is hidden in valdeVik mode.
        Me.SplitContainer1.Panel1Collapsed = Me.IsMBControled
        ' The explorer is docked even when its panel is collapsed, so
        ' ProjectExplorerToolStripMenuItem can show it later.
        Me.DockWinInControl(wProjectExplorer, Me.ProjectManagementPanel)
        wProjectExplorer.TreeViewImageList = Me.ProjectTreeViewImageList
        wProjectExplorer.ToolBarImageList = Me.ProjectToolBarImageList
        wProjectExplorer.ShowStatusInIcon = True

        wProjectExplorer.Display(AppData)

        ' Both input views are docked into the right panel with wViewCase7 hidden, so the main
        ' input is the visible one until GeometryCaseChanged swaps them.
        DockWinInControl(wMainInput, Me.SplitContainer1.Panel2)
        wMainInput.Show()

        DockWinInControl(wMainInput, Me.SplitContainer1.Panel2)
        wViewCase7.Hide()
        DockWinInControl(wViewCase7, Me.SplitContainer1.Panel2)
        wMainInput.Show()


        'Set DesignCode Text on Statubar 
        ' -------------------------------------------------------------------------------------
        mDesignCode = CType(ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IDesignCodeService)), IDesignCodeService)
        ' Startup stops with an exception when the design code service is missing; the status
        ' label is only set when a code is already present.
        If mDesignCode IsNot Nothing Then
            If mDesignCode.Code IsNot Nothing Then
                Me.DesinCodeToolStripStatus.Text = mDesignCode.Code.ToString
            End If
        Else
            Throw New Exception("IDesignCodeService not found!")
        End If
        DirectCast(New DesignCodeServiceStartUpCommand, IStartupCommand).Run()
        '-----------------------------------------------------------------------------------------

        'Initialisation ToolBar Geometry-Case 
        '-----------------------------------------------------------------------------------------
        mGeometryCase = CType(
            ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IGeometryCaseService)),
            Common.IGeometryCaseService)
        ' The buttons are built before the startup command runs, because DesignCodeChanged and
        ' GeometryCaseChanged address them by index and Tag.
        If mGeometryCase IsNot Nothing Then
            InitGeometryCaseToolBar()
        Else
            Throw New Exception("IGeometryCaseService not found!")
        End If
        DirectCast(New GeometryCaseServiceStartUpCommand, IStartupCommand).Run()
        '-----------------------------------------------------------------------------------------


        Me.InitMeasureContextMenus()


        ' Enabling and refreshing the view controller after all services are set up hands the
        ' model to the views.
        DirectCast(ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController).Enabled = True
        DirectCast(ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController).Refresh() ' Set Model to the view.


        Me.SetWindowText()

        ' Falls back to Normal when no state was stored; a stored Minimized is turned into Normal
        ' below so the window never opens minimized.
        Me.WindowState = ParseEnum(Of FormWindowState)(Setting.GetValue("MainForm", "WindowState", FormWindowState.Normal.ToString).ToString)

        If MyBase.WindowState = FormWindowState.Minimized Then
            MyBase.WindowState = FormWindowState.Normal
        End If

        ' Falls back to the current splitter distance when no value was stored.
        Me.SplitContainer1.SplitterDistance = CInt(Setting.GetValue("MainForm", "Splitter_V", Me.SplitContainer1.SplitterDistance))

        ' Diagramm Darstellung starten
        Me.ResultController.Run()

        ' Reset after setup so the initialization steps leave the data unmodified.
        Me.AppData.Changed = False
        Me.Cursor = Cursors.Default

        OnInitializationFinalised()

        If Me.IsMBControled Then
            Dim mbService = ApplicationServices.getSingletonService(Of ImbAECService)()
            If mbService IsNot Nothing Then
                mbService.Load()
            End If
        Else
            ' Outside the controlled mode a restoration file takes precedence over the command
            ' line. Argument 0 is the program path, so an upper bound above 0 means at least one
            ' argument; only the first is used, and only if that file exists. Example: "app.exe
            ' slab.hit" loads slab.hit.
            Dim restorationFile = New SellaVia.Data.WPF.Restoration.Restoration().GetRestorationFileInfo(AppData.RestorationFiles)

            If restorationFile IsNot Nothing Then
                LoadFile(restorationFile.FullName)
            ElseIf Environment.GetCommandLineArgs.GetUpperBound(0) > 0 Then
                Dim wCommands As String() = Environment.GetCommandLineArgs
                If File.Exists(wCommands(1)) Then
                    AppLoadSave.Load(wCommands(1))
                End If
            End If

            ' The update check runs in the background only when the program property asks for it.
            If ProgramProperties.StartWithUpdateCheck Then
                Dim backgroundCheck As New SellaVia.Update.WpfDialog.BackgroundUpdateCheck()
                backgroundCheck.Start()
            End If

        End If
    End Sub


    ''' <summary>
    ''' A running calculation is cancelled first. In the controlled mode the data is saved through
    ''' the service; otherwise the file helper's question decides whether the close goes ahead.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If _Calculation IsNot Nothing AndAlso _Calculation.IsBusy Then
            _Calculation.Cancel()
        End If
        If Me.IsMBControled Then
            Dim mbService = ApplicationServices.getSingletonService(Of ImbAECService)()
            If mbService IsNot Nothing Then
                mbService.Save()
            End If
        Else
            ' Only outside valdeVik mode can the user stop the close. In that mode the data is saved
            ' through the service and the close always proceeds.
            e.Cancel = Not AppLoadSave.SecurityQuestion()
        End If

        ' Cleanup runs only for a close that goes ahead; a cancelled close keeps the view attached
        ' and the plug-ins active.
        If Not e.Cancel Then
            ViewController.Detach(Me)
            If AppLoadSave IsNot Nothing Then
                AppLoadSave.SaveSettings()
            End If

            Me.SaveSettings()


            ' The end line is written before the listeners are flushed and disposed, so it still
            ' reaches them.
            System.Diagnostics.Trace.WriteLineIf(TSW.TraceInfo, "Programmende")
            For s As Integer = 0 To Trace.Listeners.Count - 1
                Trace.Listeners(s).Flush()
                Trace.Listeners(s).Dispose()
            Next

            'Stop all PlugIns
            If PlugIns IsNot Nothing Then
                ' Each configured plug-in is deactivated in list order.
                For iPlugIn As Integer = 0 To PlugIns.Count - 1
                    PlugIns(iPlugIn).PlugIn.DeActivate()
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the handlers added in the constructor, InitMeasureContextMenus and frmMain_Load, so
    ''' the shared services no longer reference this form. Setting PlusService to Nothing detaches
    ''' its handler through the property setter.
    ''' </summary>
    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If _Calculation IsNot Nothing Then
            RemoveHandler _Calculation.Cleared, AddressOf Me.Calculation_CalculatinCleared
            RemoveHandler _Calculation.Started, AddressOf Me.Calculation_CalculatinStarted
            RemoveHandler _Calculation.Calculated, AddressOf Me.Calculation_IsCalculated
            RemoveHandler _Calculation.ProgressChanged, AddressOf Me.Calculation_ProgressChanged
        End If
        Dim wMeasurementService As IHitMeasurementService = ApplicationServices.getSingletonService(Of IMeasureUnitService)
        If wMeasurementService IsNot Nothing Then
            RemoveHandler wMeasurementService.MeasureUnitChanged, AddressOf AppMeasureUnit_MeasureUnitChanged
        End If
        Dim hitDataBase As HIT.Contract.IHitDataBase = HIT.Services.ApplicationServices.getSingletonService(Of HIT.Contract.IHitDataBase)
        If hitDataBase IsNot Nothing Then
            RemoveHandler hitDataBase.PropertyChanged, AddressOf Me.hitDataBase_PropertyChanged
        End If
        Me.PlusService = Nothing
    End Sub

#Region "Menus & ToolStrip"
    ''' <summary>
    ''' Only when the helper's question returns True is the data cleared, the file name emptied and
    ''' the title reset.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        If AppLoadSave.SecurityQuestion Then
            AppData.Clear()
            AppLoadSave.FileName = ""
            AppData.Changed = False
            Me.SetWindowText()
        End If
    End Sub
    ''' <summary>
    ''' Open, Save and Save As are passed straight to the file helper.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        AppLoadSave.Load()
    End Sub
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        AppLoadSave.Save()
    End Sub
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        AppLoadSave.SaveAs()
    End Sub
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Toggles the explorer panel; MenuStrip1_MenuActivate keeps the check mark in step.
    ''' </summary>
    Private Sub ProjectExplorerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectExplorerToolStripMenuItem.Click
        Me.SplitContainer1.Panel1Collapsed = Not Me.SplitContainer1.Panel1Collapsed
    End Sub

    Private Sub ProjectManagementCloseLabel_CloseClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectManagementCloseLabel.CloseClicked
        Me.SplitContainer1.Panel1Collapsed = True
    End Sub

    ''' <summary>
    ''' The check mark is refreshed when the menu opens, because the close label can collapse the
    ''' panel without touching the menu.
    ''' </summary>
    Private Sub MenuStrip1_MenuActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStrip1.MenuActivate
        Me.ProjectExplorerToolStripMenuItem.Checked = Not Me.SplitContainer1.Panel1Collapsed
    End Sub

    ''' <summary>
    ''' Tool strip buttons are matched by Name and forward to the matching menu item, so each action
    ''' and its enabled state live in one place. Unmatched items do nothing here.
    ''' </summary>
    Private Sub MainToolStrip_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MainToolStrip.ItemClicked
        Select Case e.ClickedItem.Name
            Case Me.NewToolStripButton.Name
                Me.NewToolStripMenuItem.PerformClick()
            Case Me.OpenToolStripButton.Name
                Me.OpenToolStripMenuItem.PerformClick()
            Case Me.SaveToolStripButton.Name
                Me.SaveToolStripMenuItem.PerformClick()
            Case Me.SaveAsToolStripMenuItem.Name
                Me.SaveAsToolStripMenuItem.PerformClick()
            Case Me.HilfeToolStripButton.Name
                Me.HelpContentToolStripMenuItem.PerformClick()
            Case Me.TenderSpecificationToolStripButton.Name
                Me.TenderSpecificationToolStripMenuItem.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' Waits for a running calculation by pumping messages, then sets the case from the button's
    ''' Tag and writes its ID into the model. The clicked button is unchecked here;
    ''' GeometryCaseChanged checks the button whose Tag matches the current case.
    ''' </summary>
    Private Sub GeomtrieCaseToolStrip_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles GeomtrieCaseToolStrip.ItemClicked
        While Me._Calculation.IsBusy
            Application.DoEvents()
        End While
        Me.mGeometryCase.SetGeometryCaseAsString(e.ClickedItem.Tag.ToString)
        DirectCast(ViewController.Model, HitPosition).Geometry.GeometryCase = Me.mGeometryCase.GeometryCase.ID
        DirectCast(e.ClickedItem, ToolStripButton).Checked = False
    End Sub


    ''' <summary>
    ''' Refreshes both unit status labels from the measurement service after any unit change.
    ''' </summary>
    Private Sub AppMeasureUnit_MeasureUnitChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim wMeasurementService As IHitMeasurementService _
            = ApplicationServices.getSingletonService(Of IMeasureUnitService)
        Me.SlabLinearUnitToolStripStatusLabel.Text = DirectCast(wMeasurementService.SlabLinearUnit, MeasurementUnit).Symbol
        Me.MainLinearUnitToolStripStatusLabel.Text = DirectCast(wMeasurementService.MainLinearUnit, MeasurementUnit).Symbol
    End Sub

    ''' <summary>
    ''' Finds the unit whose symbol equals the clicked item's text. When EditLinearUnit is the same
    ''' instance as the slab unit, the slab unit is replaced, otherwise the main unit. Example: a
    ''' right-click on the slab label then "cm" sets the slab unit to the cm unit. If slab and main
    ''' are the same instance, the slab branch is taken.
    ''' </summary>
    Private Sub LinearMeasureToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim wLinearUnits() As MeasurementUnit(Of Linear) = MeasurementUnit(Of Linear).GetUnits()
        Dim wLinearUnitSymbol As String = DirectCast(sender, ToolStripMenuItem).Text

        For i As Integer = 0 To wLinearUnits.GetUpperBound(0)
            If wLinearUnits(i).Symbol = wLinearUnitSymbol Then
                If Me.EditLinearUnit Is DirectCast(ApplicationServices.getSingletonService(Of IMeasureUnitService), IHitMeasurementService).SlabLinearUnit Then
                    DirectCast(ApplicationServices.getSingletonService(Of IMeasureUnitService), IHitMeasurementService).SlabLinearUnit = wLinearUnits(i)
                Else
                    DirectCast(ApplicationServices.getSingletonService(Of IMeasureUnitService), IHitMeasurementService).MainLinearUnit = wLinearUnits(i)
                End If


            End If
        Next


    End Sub

    ''' <summary>
    ''' Checks only the item whose text equals the symbol of EditLinearUnit, which a MouseDown
    ''' handler sets before showing the menu.
    ''' </summary>
    Private Sub LinearMeasrureContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LinearMeasureContextMenuStrip.Opening
        Dim wMeasurementService As IHitMeasurementService = ApplicationServices.getSingletonService(Of IMeasureUnitService)

        For i1 As Integer = 0 To Me.LinearMeasureContextMenuStrip.Items.Count - 1
            DirectCast(Me.LinearMeasureContextMenuStrip.Items(i1), ToolStripMenuItem).Checked = (Me.LinearMeasureContextMenuStrip.Items(i1).Text = Me.EditLinearUnit.Symbol)
        Next
    End Sub


    ''' <summary>
    ''' Only a right-click opens the menu. The position is converted from label coordinates to
    ''' status strip coordinates: a label at X = 400 clicked at e.X = 10 shows the menu at 410.
    ''' </summary>
    Private Sub SlabLinearUnitToolStripStatusLabel_MouseDown(ByVal sender As Object, _
                                                             ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles SlabLinearUnitToolStripStatusLabel.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Me.EditLinearUnit = DirectCast(ApplicationServices.getSingletonService(Of IMeasureUnitService), IHitMeasurementService).SlabLinearUnit
            Me.LinearMeasureContextMenuStrip.Show(Me.StatusStrip1, _
                                                  New Point(Me.SlabLinearUnitToolStripStatusLabel.Bounds.X + e.X, _
                                                            Me.SlabLinearUnitToolStripStatusLabel.Bounds.Y + e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Same as the slab label, but the menu edits the main linear unit.
    ''' </summary>
    Private Sub MainLinearUnitToolStripStatusLabel_MouseDown(ByVal sender As Object, _
                                                             ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles MainLinearUnitToolStripStatusLabel.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Me.EditLinearUnit = DirectCast(ApplicationServices.getSingletonService(Of IMeasureUnitService), IHitMeasurementService).MainLinearUnit
            Me.LinearMeasureContextMenuStrip.Show(Me.StatusStrip1, _
                                                  New Point(Me.MainLinearUnitToolStripStatusLabel.Bounds.X + e.X, _
                                                            Me.MainLinearUnitToolStripStatusLabel.Bounds.Y + e.Y))
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Shows the code, makes each case button visible only when the code lists that case, and moves
    ''' the model to the first listed case when its current case is not allowed. Example: a code
    ''' listing Case2 and Case3 with the model at Case7 hides the Case7 button and sets the model to
    ''' Case2.
    ''' </summary>
    Private Sub DesignCodeChanged()
        Me.DesinCodeToolStripStatus.Text = Me.mDesignCode.Code.ToString

        Dim wDesignCode As DesignCode = DirectCast(Me.mDesignCode.Code, DesignCode)
        For iCase As Integer = 0 To Me.mGeometryCase.AvailableCases.Count - 1
            ' A case button is visible only when the current design code lists that case. The
            ' buttons were built in the order of AvailableCases, so button iCase is case iCase.
            Me.GeomtrieCaseToolStrip.Items.Item(iCase).Visible = wDesignCode.GeometryCases.Contains(Me.mGeometryCase.AvailableCases(iCase).ID)
        Next iCase


        Dim wHitPosition As HitPosition = DirectCast(ViewController.Model, HitPosition)

        If Not wDesignCode.GeometryCases.Contains(wHitPosition.Geometry.GeometryCase) Then
            ' Assumes the design code lists at least one geometry case.
            mGeometryCase.SetGeometryCaseAsString(wDesignCode.GeometryCases.Item(0))
            wHitPosition.Geometry.GeometryCase = mGeometryCase.GeometryCase.ID
        End If

    End Sub

    ''' <summary>
    ''' DesignCodeChanged runs first, so button visibility and any fallback case are settled before
    ''' the check marks are set.
    ''' </summary>
    Private Sub GeometryCaseChanged()

        DesignCodeChanged()

        'Status von Toolstrip-button
        ' Check Geometry Case
        '-----------------------------
        For Each wToolStripItem As ToolStripItem In Me.GeomtrieCaseToolStrip.Items
            ' Each button is checked exactly when its Tag equals the current case ID; the others
            ' are unchecked.
            If TypeOf wToolStripItem Is ToolStripButton Then
                If DirectCast(wToolStripItem, ToolStripButton).Checked Then    'ForAll own View ToolStripItems
                    If Not wToolStripItem.Tag.ToString = Me.mGeometryCase.GeometryCase.ID Then
                        DirectCast(wToolStripItem, ToolStripButton).Checked = False
                    End If
                Else
                    If wToolStripItem.Tag.ToString = Me.mGeometryCase.GeometryCase.ID Then
                        DirectCast(wToolStripItem, ToolStripButton).Checked = True
                    End If
                End If
            End If
        Next
        '-----------------------------

        Select Case Me.mGeometryCase.GeometryCase.ID
            ' Views are swapped only when the wrong one is visible; if neither is visible, neither
            ' is shown.
            Case "Case7"
                If wMainInput.Visible Then
                    wMainInput.Hide()
                    wViewCase7.Show()
                End If
            Case Else
                If wViewCase7.Visible Then
                    wViewCase7.Hide()
                    wMainInput.Show()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Only "AllowHIT2" is handled: the top tool strip panel turns OrangeRed while it is allowed
    ''' and returns to the system control colour otherwise.
    ''' </summary>
    Public Sub hitDataBase_PropertyChanged(ByVal sender As Object, _
                                           ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case "AllowHIT2"
                Dim hitDataBase As HIT.Contract.IHitDataBase = HIT.Services.ApplicationServices.getSingletonService(Of HIT.Contract.IHitDataBase)
                If hitDataBase IsNot Nothing Then
                    If Not hitDataBase.AllowHIT2 Then
                        Me.ToolStripContainer1.TopToolStripPanel.BackColor = SystemColors.Control
                    Else
                        Me.ToolStripContainer1.TopToolStripPanel.BackColor = Color.OrangeRed
                    End If

                End If
        End Select
    End Sub

    ''' <summary>
    ''' The property names must match the strings the model raises, including their spelling.
    ''' "IModel" (model replaced) is handled like a case change. Exceptions are logged with the
    ''' model XML and not rethrown, and the trace line is written in either case.
    ''' </summary>
    Public Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        Try

            Select Case e.PropertyName
                Case "GeneralStatements.DesignCode"
                    DesignCodeChanged()
                Case "Geomentry.GeometryCase", "IModel"
                    GeometryCaseChanged()

            End Select
        Catch ex As Exception
            Dim wDataElementService As SellaVia.Services.IDataElementService = ApplicationServices.getSingletonService(Of SellaVia.Services.IDataElementService)()
            Dim wModel As HitPosition = DirectCast(DirectCast(ApplicationServices.GetInstance().GetService(GetType(IViewController)), Common.IViewController).Model, HitPosition)
            LogWriter.Write(ELogType.Error, ex, wDataElementService.Root.GetDataXML(wModel))
        End Try

        Trace.WriteLineIf(TSW.TraceInfo, e.PropertyName, "ModelPropertyChanged")
    End Sub

    ''' <summary>
    ''' "IsUnlock" toggles the checkbox and button but not the separator, which is set only at load.
    ''' "IsActive" mirrors Enabled into the checkbox and highlights it; the resulting CheckedChanged
    ''' writes the same value back to the service.
    ''' </summary>
    Public Sub OnPlusServiceChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case "IsUnlock"
                Me.ToolStripPlusCheckBox.Visible = PlusService.IsUnlock
                Me.ToolStripPlusButton.Visible = PlusService.IsUnlock
            Case "IsActive"
                Me.ToolStripPlusCheckBox.Checked = m_plusService.Enabled
                If PlusService.Enabled Then
                    Me.ToolStripPlusCheckBox.BackColor = Color.Yellow
                    Me.ToolStripPlusCheckBox.ForeColor = Color.Red
                Else
                    Me.ToolStripPlusCheckBox.BackColor = Control.DefaultBackColor
                    Me.ToolStripPlusCheckBox.ForeColor = Control.DefaultForeColor
                End If

        End Select
    End Sub

    ''' <summary>
    ''' On activation, every tool strip item in any ToolStripPanel of the container that is still in
    ''' the selected state is clicked.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        For Each wToolStripPanel As Control In Me.ToolStripContainer1.Controls
            If TypeOf wToolStripPanel Is ToolStripPanel Then
                Dim wToolStripPanel1 As ToolStripPanel = DirectCast(wToolStripPanel, ToolStripPanel)
                For Each wToolStrip As ToolStrip In wToolStripPanel1.Controls
                    For Each wToolStripItem As ToolStripItem In wToolStrip.Items
                        If wToolStripItem.Selected Then
                            wToolStripItem.PerformClick()
                        End If
                    Next
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Print, preview and export stay disabled until the next Calculated event.
    ''' </summary>
    Private Sub Calculation_CalculatinCleared(ByVal sender As Object, ByVal e As EventArgs)
        Me.PrintToolStripButton.Enabled = False
        Me.PreViewToolStripButton.Enabled = False


        Me.ResultprintToolStripMenuItem.Enabled = False
        Me.PreViewToolStripMenuItem.Enabled = False

        Me.PrintExportToolStripButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Refreshing the status strip repaints the progress bar at once instead of waiting for the
    ''' next paint.
    ''' </summary>
    Private Sub Calculation_CalculatinStarted(ByVal sender As Object, ByVal e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Me.ToolStripProgressBar1.Visible = True
        Me.StatusStrip1.Refresh()
    End Sub

    ''' <summary>
    ''' Resets the progress bar and enables printing. The work place switches to "Calculated" for
    ''' every listed case; Case7 and any other ID keep the current work place.
    ''' </summary>
    Private Sub Calculation_IsCalculated(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Default
        Me.ToolStripProgressBar1.Visible = False
        Me.ToolStripProgressBar1.Value = 0

        Select Case DirectCast(ViewController.Model, HitPosition).Geometry.GeometryCase
            Case "Case1_1", "Case1_2", "Case2", "Case3", "Case4", "Case5", "Case6"
                ViewController.WorkPlace = "Calculated"
        End Select

        Me.PrintToolStripButton.Enabled = True
        Me.PreViewToolStripButton.Enabled = True

        Me.ResultprintToolStripMenuItem.Enabled = True
        Me.PreViewToolStripMenuItem.Enabled = True


        Me.PrintExportToolStripButton.Enabled = True

    End Sub

    ''' <summary>
    ''' CInt rounds half to even, so 42.5 gives 42; the value must lie within the bar's Minimum and
    ''' Maximum, or the ProgressBar throws.
    ''' </summary>
    Private Sub Calculation_ProgressChanged(ByVal sender As Object, ByVal e As HIT.Contract.ProgressChangedEventArgs)
        Me.ToolStripProgressBar1.Value = CInt(e.Procent)
        Me.ToolStripProgressBar1.ProgressBar.Update()
    End Sub

#Region "Print"

    ''' <summary>
    ''' The buttons forward to the menu items so the print logic stays in the menu handlers.
    ''' </summary>
    Private Sub PrintToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripButton.Click

        Me.ResultprintToolStripMenuItem.PerformClick()

    End Sub

    Private Sub PreViewToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreViewToolStripButton.Click
        Me.PreViewToolStripMenuItem.PerformClick()
    End Sub


    ''' <summary>
    ''' Preview and print are skipped silently when no printing service is registered.
    ''' </summary>
    Private Sub PreViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreViewToolStripMenuItem.Click
        If Me._Printing IsNot Nothing Then
            Me._Printing.PreView(HIT.Contract.EPrintSubject.Result)
        End If
    End Sub

    ''' <summary>
    ''' The parts list manager is fetched from the services on each click.
    ''' </summary>
    Private Sub PartlistPrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartlistPrintToolStripMenuItem.Click
        Dim oPartListManager As HIT.Contract.IPartsListManager =
            ApplicationServices.GetInstance.GetService(GetType(HIT.Contract.IPartsListManager))

        oPartListManager.Print()
    End Sub

    Private Sub ResultprintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultprintToolStripMenuItem.Click
        If Me._Printing IsNot Nothing Then
            Me._Printing.Print(HIT.Contract.EPrintSubject.Result)
        End If
    End Sub


    Private Sub PartListToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartListToolStripButton.Click
        Me.PartsListToolStripMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' The chosen file name is passed to the printing service; nothing happens when the dialog is
    ''' cancelled.
    ''' </summary>
    Private Sub PrintExportToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintExportToolStripButton.Click
        If Me._Printing IsNot Nothing Then
            Dim wSaveDialog As New SaveFileDialog
            wSaveDialog.Filter = "PNG files (*.png)|*.png|JPG files (*.jpg)|*.jpg|GIF files (*.gif)|*.gif|EMF files (*.emf)|*.emf"

            If wSaveDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me._Printing.PrintImage(HIT.Contract.EPrintSubject.Result, wSaveDialog.FileName)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the page settings of the printing service, if one is registered.
    ''' </summary>
    Private Sub PrintSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintSettingsToolStripMenuItem.Click
        If Me._Printing IsNot Nothing Then
            Me._Printing.PageSettings()
        End If
    End Sub
#End Region


    Private Sub ChartsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChartsToolStripMenuItem.Click

    End Sub


#End Region

#Region "Project"

    ''' <summary>
    ''' Opens the parts list through the service fetched on each click.
    ''' </summary>
    Private Sub PartsListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartsListToolStripMenuItem.Click

        Dim partListService As HIT.Contract.IPartsListManager =
            ApplicationServices.GetInstance.GetService(GetType(HIT.Contract.IPartsListManager))

        partListService.Show()
    End Sub

    ''' <summary>
    ''' Moves the explorer's selection to the project node; the next handler does the same for the
    ''' position node.
    ''' </summary>
    Private Sub EditProjectdataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditProjectdataToolStripMenuItem.Click
        wProjectExplorer.SetSelectedNode_Project()
    End Sub

    Private Sub EditPositionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditPositionToolStripMenuItem.Click
        wProjectExplorer.SetSelectedNode_Position()
    End Sub

    ''' <summary>
    ''' Results are shown through the preview command.
    ''' </summary>
    Private Sub ResultsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultsToolStripMenuItem.Click
        PreViewToolStripMenuItem.PerformClick()
    End Sub
    ''' <summary>
    ''' The Using block disposes the dialog after it closes.
    ''' </summary>
    Private Sub RegistrationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegistrationToolStripMenuItem.Click
        Dim wSoftReg As SellaVia.SoftReg.IHDSoftReg = SellaVia.SoftReg.SRFactory.SoftReg()
        Using wRegDia As New SellaVia.SoftRegAuto.frmRegistration(wSoftReg, False, False, True, False, "")
            wRegDia.ShowDialog()
        End Using
    End Sub
#End Region

#Region "Help"

    ''' <summary>
    ''' Starts an e-mail to the address from the resources with the product name.
    ''' </summary>
    Private Sub EMailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EMailToolStripMenuItem.Click
        SellaVia.EMail.Start(My.Resources.Resources.EMail, Application.ProductName)
    End Sub

    ''' <summary>
    ''' Opens the web address from the resources through the shell.
    ''' </summary>
    Private Sub WebToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebToolStripMenuItem.Click
        System.Diagnostics.Process.Start(My.Resources.Resources.Web)
    End Sub


    ''' <summary>
    ''' Shows the about dialog modally and disposes it afterwards.
    ''' </summary>
    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click
        Using wForm As New frmAbout()
            wForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Builds the startup path, adding a backslash when missing, then "Help\" and the resource file
    ''' name, and returns an empty string when that file does not exist. Example: "C:\App" gives
    ''' "C:\App\Help\" plus the file name.
    ''' </summary>
    Private Function GetHelpFile() As String

        Dim wHelpFileName As String = String.Empty

        'Hilfefile ermitteln

        wHelpFileName = Application.StartupPath.Trim

        If Not wHelpFileName(wHelpFileName.Length - 1) = "\" Then
            wHelpFileName = wHelpFileName & "\"
        End If

        wHelpFileName = wHelpFileName & "Help\" & My.Resources.Resources.HelpFile

        If Not System.IO.File.Exists(wHelpFileName) Then
            Return String.Empty
        End If

        Return wHelpFileName
    End Function

    ''' <summary>
    ''' Both help commands do nothing when GetHelpFile finds no file.
    ''' </summary>
    Private Sub HelpIndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpIndexToolStripMenuItem.Click

        Dim wHelpFileName As String = GetHelpFile()

        If wHelpFileName.Length = 0 Then Exit Sub


        'Hilfedatei anzeigen

        Help.ShowHelp(Me, wHelpFileName, HelpNavigator.Index)

    End Sub

    Private Sub HelpContentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpContentToolStripMenuItem.Click

        Dim wHelpFileName As String = GetHelpFile()

        If wHelpFileName.Length = 0 Then Exit Sub


        'Hilfedatei anzeigen

        Help.ShowHelp(Me, wHelpFileName, HelpNavigator.TableOfContents)

    End Sub

    ''' <summary>
    ''' Opens a fixed web page through the shell.
    ''' </summary>
    Private Sub TenderSpecificationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TenderSpecificationToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.ausschreiben.de/online/katalog/dalnono/dalnono.php")
    End Sub

    ''' <summary>
    ''' Passes the entry assembly's version to the update dialog.
    ''' </summary>
    Private Sub UpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateToolStripMenuItem.Click
        Dim version = Assembly.GetEntryAssembly.GetName.Version
        Dim updateWindow As New SellaVia.Update.WpfDialog.UpdateWindow()
        updateWindow.ShowDialog(version)
    End Sub

    ''' <summary>
    ''' Opens the plus options dialog when a plus service exists.
    ''' </summary>
    Private Sub ToolStripPlusButton_Click(sender As Object, _
                                          e As EventArgs) _
        Handles ToolStripPlusButton.Click
        If Me.m_plusService IsNot Nothing Then
            Me.m_plusService.ShowOptionsDialogWindow()
        End If
    End Sub

    ''' <summary>
    ''' Writes the checkbox state to the service; OnPlusServiceChanged mirrors the service state
    ''' back into the checkbox.
    ''' </summary>
    Private Sub ToolStripPlusCheckBox_CheckedChanged(sender As Object, _
                                                     e As EventArgs) _
        Handles ToolStripPlusCheckBox.CheckedChanged
        If Me.m_plusService IsNot Nothing Then
            Me.m_plusService.Enabled = ToolStripPlusCheckBox.Checked
        End If
    End Sub

#End Region

End Class
