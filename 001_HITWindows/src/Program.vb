' Application entry point that prepares the environment, shows the login splash and runs the main
' window. Locally it loads default settings, registers the software and uses the executable folder
' for databases. Under Citrix it reads a serialized configuration and moves settings and databases
' to the user path. A progress window runs on its own thread until the main window raises
' InitializationFinalised, and a UI-thread exception handler saves restoration data before showing
' error details.
Imports System.Threading
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Kernel
Imports HIT.Contract
Imports HIT.Project
Imports System.Configuration
Imports System.Xml
Imports Citrix_TerminalServer_Config
Imports HIT.Services
Imports SellaVia.Services

Public Class Program
    Implements IMain
    ''' <summary>
    ''' Created on the main thread but shown and closed on the progress thread, so it is shared
    ''' between both.
    ''' </summary>
    Private Shared ProgressWindow As frmProgressWindow
    ''' <summary>
    ''' Starts unset and is signalled once the progress window has a handle; InitializationFinalised
    ''' waits on it before BeginInvoke.
    ''' </summary>
    Private Shared ProgressHandleCreated As New ManualResetEvent(False)

    Protected Delegate Sub _
        CloseProgressWindowDelegate()

    ''' <summary>
    ''' The file name, program ID and key are passed to SoftReg and to the Citrix admin dialog.
    ''' </summary>
    Private Shared _ConfigFileName As String = "Dalnono_config.cfg"
    Private Shared _programID As String = "F2D"
    Private Shared _genKey As String = "<GEN_KEY>"
    Private Shared _Data As Citrix_TerminalServer_Config.cConfigData

    Public Sub Main(args() As String) Implements SellaVia.Kernel.IMain.Main

        'Build the GUI
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' Hier einen relaxten Parameter für Local und Citrix setzen
        If Environments.GetTypeOfRuntimeEnvironment.Equals("Local") Or ProgramProperties.StartWithoutRemoteProtocol Then
            'If only local
            'Load (application) settings
            If ProgramProperties.StartWithSettings Then
                Setting.Load(String.Empty, "Default")
            End If
            'Software registration
            If ProgramProperties.StartWithSoftReg Then
                SoftReg.SRFactory.SoftReg(_programID, _genKey)
            End If
            'Define the database directory
            ProgramProperties.DatabaseDirectory = New System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).DirectoryName
            ' Yields the LocalApplicationData folder, a separator, then HIT, for example
            ' <LocalAppData>\HIT.
            ProgramProperties.CustomDatabaseDirectory = String.Format("{1}{0}{2}", IO.Path.DirectorySeparatorChar, Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HIT")
        Else
            'If Citrix configuration object reading needed:
            Dim folderStartVB As String = New System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).DirectoryName
            Dim fileConfig As String = String.Empty
            ' A config file already in the executable folder is used directly; otherwise the admin
            ' dialog is shown, and only an OK result sets the same path. Any other result leaves
            ' fileConfig empty and skips loading.
            If System.IO.File.Exists(System.IO.Path.Combine(folderStartVB, Program._ConfigFileName)) Then
                fileConfig = System.IO.Path.Combine(folderStartVB, Program._ConfigFileName)
            Else
                Using _GetCitrixConfig As New Citrix_TerminalServer_Config.frmAdminConfigCustomDialog(Program._programID, Program._genKey, False)
                    _GetCitrixConfig.ShowDialog()
                    If _GetCitrixConfig.DialogResult = DialogResult.OK Then
                        fileConfig = System.IO.Path.Combine(folderStartVB, Program._ConfigFileName)
                    End If
                End Using
            End If
            'Config data from Citrix laden.
            If fileConfig <> String.Empty Then
                Try
                    Program._Data = Citrix_TerminalServer_Config.cXML_Serializer.XMLDeSerialize(Of Citrix_TerminalServer_Config.cConfigData)(fileConfig)
                    ' A null result and any exception below both show an error and end the process
                    ' with exit code 0.
                    If Program._Data Is Nothing Then
                        Dim strError As String = String.Format("The configuration file in the application directory could not be read. This file should not be write protected. Please ask your system administrator", Environment.NewLine)
                        MessageBox.Show(strError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Environment.Exit(0)
                    Else
                        If ProgramProperties.StartWithSettings Then
                            Setting.Load(System.IO.Path.Combine(Program._Data.Path_ConfigFileUser, "HTA.cfg"), "Default")
                        End If
                        ' Databases are copied to the user config path before DatabaseDirectory is
                        ' pointed there, so later access finds them.
                        Environments.CopyDatabases(Program._Data.Path_ConfigFileUser)
                        ProgramProperties.DatabaseDirectory = Program._Data.Path_ConfigFileUser
                    End If
                Catch ex As Exception
                    MessageBox.Show("Access to Citrix configuration file failed:" & vbLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Environment.Exit(0)
                End Try

            End If

        End If

        ' Initializes the calculation service with the command-line arguments before any window is
        ' built.
        If ProgramProperties.ProgramMode = EProgramMode.CalculationOnly Then
            'Initialize calculation service
            ApplicationServices.getSingletonService(Of ImbAECService).Init(args)
            'Do not show any GUI
        End If

        ' Stays Nothing in calculation-only mode, because the splash is only created otherwise.
        Dim _SplashScreen As frmSplashScreen = Nothing
        If ProgramProperties.ProgramMode <> EProgramMode.CalculationOnly Then
            'Build and show user login dialog
            _SplashScreen = New frmSplashScreen()
            _SplashScreen.ShowDialog()
        End If

        ' AndAlso short-circuits, so Aborted is only read when the splash was created, never on
        ' Nothing.
        If Not ProgramProperties.ProgramMode = EProgramMode.CalculationOnly _
            AndAlso _SplashScreen.Aborted Then Exit Sub

        ProgressWindow = New frmProgressWindow
        AddHandler ProgressWindow.HandleCreated, Sub() ProgressHandleCreated.Set()
        ' The progress window gets its own thread because ShowDialog runs a message loop there,
        ' keeping it responsive while frmMain initializes on this thread.
        Dim _ProgressWindowThread As New Thread(New ThreadStart(AddressOf ShowProgressWindow))
        _ProgressWindowThread.Start()
        'Building and show GUI
        Dim _MainWin As New frmMain
        AddHandler _MainWin.InitializationFinalised, AddressOf Program.InitializationFinalised
        AddHandler Application.ThreadException, AddressOf GlobalExceptionHandler
        ' Blocks until the main window closes.
        Application.Run(_MainWin)
    End Sub
    ''' <summary>
    ''' ShowDialog returns only after CloseProgressWindow runs; disposing here keeps creation and
    ''' disposal on the same thread.
    ''' </summary>
    Private Shared Sub ShowProgressWindow()
        ProgressWindow.ShowDialog()
        ProgressWindow.Dispose()
    End Sub

    Private Shared Sub InitializationFinalised(sender As Object, e As EventArgs)

        ' BeginInvoke hands the close to the progress window's own thread, because the event
        ' fires on the UI thread. It needs the window's handle, so this waits until that thread
        ' has created it.
        ProgressHandleCreated.WaitOne()
        ProgressWindow.BeginInvoke(New CloseProgressWindowDelegate(AddressOf CloseProgressWindow))
    End Sub
    ''' <summary>
    ''' Runs on the progress thread through BeginInvoke; closing ends the ShowDialog call in
    ''' ShowProgressWindow.
    ''' </summary>
    Private Shared Sub CloseProgressWindow()
        ProgressWindow.Close()
    End Sub

    ''' <summary>
    ''' Registered on Application.ThreadException, so it handles unhandled exceptions on the UI
    ''' thread. A failed restoration save is swallowed so the error dialog still appears.
    ''' </summary>
    Public Shared Sub GlobalExceptionHandler(sender As Object, e As ThreadExceptionEventArgs)
        'Trying to save data when unhandled exception in gui occurs, so it is possibel to restore data
        Try
            DirectCast(HitData.GetInstance, SellaVia.Data.StructureData).SaveRestoration()
        Catch ex As Exception

        End Try

        ' Adds diagnostics to the exception before ExceptionInfo is built from it.
        AddDataToException(e.Exception)
        Dim ExceptionInfoObject = New ExceptionHandling.ExceptionInfo(e.Exception)
        Dim frmGlobal As New ExceptionHandling.frmExceptionInfo(ExceptionInfoObject)
        With frmGlobal
            .UnhandledException = True
            .ShowAppRestartCheckBox = True
            .ShowReportErrorLabel = True
            .ShowDebugButton = True
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Attaches the customized stack log and the current position as XML to ex.Data. Data.Add
    ''' throws on a key that already exists, for example when the same exception comes through
    ''' twice; the catch swallows that and any other failure, so reporting goes on with whatever was
    ''' added.
    ''' </summary>
    Private Shared Sub AddDataToException(ByVal ex As Exception)
        Try
            ex.Data.Add("Stack", SellaVia.Log.Logger.CurrentStackCustomizedLog)

            ' Resolves the view controller through GetService on the application services and
            ' casts its model to HitPosition.
            Dim position As HitPosition = DirectCast(DirectCast(DirectCast(ApplicationServices.GetInstance, IApplicationServices).GetService(GetType(IViewController)), IViewController).Model, HitPosition)
            Dim _return As String = ApplicationServices.getSingletonService(Of SellaVia.Services.IDataElementService).Root.GetDataXML(DirectCast(position, IDataXMLValues))
            Dim xmldoc = New System.Xml.Linq.XDocument
            ' Parsing and re-serializing with DisableFormatting stores the position on one line;
            ' invalid XML ends in the catch and no Position entry is added.
            xmldoc.Add(System.Xml.Linq.XElement.Parse(_return))
            ex.Data.Add("Position", xmldoc.ToString(System.Xml.Linq.SaveOptions.DisableFormatting))
        Catch

        End Try

    End Sub
End Class
