/*
 * Starts the desktop host. It registers exception handlers and chooses where settings and
 * databases live: next to the executable when running locally, or through a remote configuration
 * otherwise. It then shows a splash screen unless in AEC mode and runs the main form. A progress
 * window runs on its own thread during startup. That window is built on the starting thread and
 * closed from the main form's Load handler once its handle exists, which a shared ManualResetEvent
 * coordinates. Unhandled exceptions are either saved to an XML file or shown in an exception
 * dialog.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using SellaVia;
using SellaVia.Common;
using SellaVia.ExceptionHandling;
using SellaVia.Kernel;
using SellaVia.Services;
using System.IO;
using SellaVia.SoftReg;
using SellaVia.Data;
using System.Reflection;
using Citrix_TerminalServer_Config;
using HIT.Contract;
using HIT.Project;
using HIT.Services;

namespace HIT.Windows.Host
{
    public class Program : IMain
    {
        static private frmProgressWindow ProgressWindow;
        /// <summary>
        /// Set from the progress window's HandleCreated event on the progress thread;
        /// InitializationFinalised blocks on it because BeginInvoke needs an existing handle.
        /// </summary>
        static private ManualResetEvent _progressHandleCreated = new ManualResetEvent(false);
        static private string _ConfigFileName = "Dalnono_config.cfg";
        private static cConfigData _Data = null;
        /// <summary>
        /// This id and the key are always passed together, to software registration and to the
        /// admin configuration dialog.
        /// </summary>
        static string _programID = "860";
        static string _genKey = "GEN_KEY_PLACEHOLDER";

        #region IMain Member

        public void Main(string[] args)
        {
            // Registered before anything else, so failures during configuration or splash are also
            // written to the ExceptionInfo file.
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
            if (ProgramProperties.StartWithHelp)
                MessageBox.Show(String.Format(Properties.Resources.UsageOfArguments00T1StartWithoutSoftwareRegistration, "\r\n", "   "), Application.ProductName , MessageBoxButtons.OK, MessageBoxIcon.Information);

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException);

            if (Environments.GetTypeOfRuntimeEnvironment().Equals("Local") ||  ProgramProperties.StartWithoutRemoteProtocol)
            {
                if (ProgramProperties.StartWithSettings)
                    Setting.Load(string.Empty, "Default");
                if (ProgramProperties.StartWithSoftReg)
                    SRFactory.SoftReg(_programID, _genKey);

                ProgramProperties.DatabaseDirectory = new FileInfo(Assembly.GetExecutingAssembly().Location).DirectoryName;
                // The arguments are placed as {1}{0}{2}, giving the LocalApplicationData folder,
                // then a separator, then "HIT".
                ProgramProperties.CustomDatabaseDirectory = String.Format("{1}{0}{2}", Path.DirectorySeparatorChar, Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HIT");
            }
            else
                ConfigRemoteAccess();
            // The AEC service receives the command line arguments before any form is created.
            if (ProgramProperties.ProgramMode == EProgramMode.AECProgram)
                ApplicationServices.getSingletonService<ImbAECService>().Init(args);
            frmSplashScreen splash = null;
            if (ProgramProperties.ProgramMode != EProgramMode.AECProgram)
            {
                splash = new frmSplashScreen();
                splash.ShowDialog();
            }
            // Splash is null in AEC mode, so this second mode check is needed before reading
            // Aborted; an aborted splash ends Main without a main window.
            if (ProgramProperties.ProgramMode != EProgramMode.AECProgram)
            {
                if (splash.Aborted)
                    return;
            }
            // Created here, before the thread starts, so ProgressWindow is already assigned and
            // its HandleCreated handler attached when ShowProgressWindow runs.
            ProgressWindow = new frmProgressWindow();
            ProgressWindow.HandleCreated += delegate { _progressHandleCreated.Set(); };
            Thread t1 = new Thread(new ThreadStart(ShowProgressWindow));
            t1.Start();
            Form mainForm = new frmMain();
            mainForm.Load += new EventHandler(InitializationFinalised);
            Application.ThreadException += new System.Threading.ThreadExceptionEventHandler(GlobalExceptionHandler);
            Application.Run(mainForm);
        }

        private void ConfigRemoteAccess()
        {
            // AEC modes are fully handled by ConfigRemoteAccess_valdeVik; every other mode falls
            // back to the Citrix or terminal server file.
            if (ConfigRemoteAccess_valdeVik())
                return;
            ConfigRemoteAccess_TerminalServerCitrix();
        }

        private void ConfigRemoteAccess_TerminalServerCitrix()
        {
            string CurrentDirectory = new FileInfo(Assembly.GetExecutingAssembly().Location).DirectoryName;
            string FileConfig = string.Empty;
            //load config file
            if (File.Exists(Path.Combine(CurrentDirectory, _ConfigFileName)))
                FileConfig = Path.Combine(CurrentDirectory, _ConfigFileName);
            else
            {//if no config file exists then start the amin config dialog
                using (frmAdminConfigCustomDialog dlg = new frmAdminConfigCustomDialog(_programID, _genKey, false))
                {
                    dlg.ShowDialog();
                    if (dlg.DialogResult == DialogResult.OK)
                        FileConfig = Path.Combine(CurrentDirectory, _ConfigFileName);
                }
            }

            // If the file is missing and the admin dialog is cancelled, FileConfig stays empty and
            // the database directories are left unset.
            if (FileConfig != string.Empty)
            {
                try
                {
                    _Data = cXML_Serializer.XMLDeSerialize<cConfigData>(FileConfig);
                    if (_Data == null)
                    {
                        System.Windows.Forms.MessageBox.Show(String.Format("The configuration file in the application directory could not be read. This file should not be write protected. Please ask your system administrator", Environment.NewLine), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        Environment.Exit(0);
                    }

                    // Environment variables in the configured user path, such as %APPDATA%, are
                    // expanded into a real folder.
                    string str_UserPath = System.Environment.ExpandEnvironmentVariables(_Data.Path_ConfigFileUser);

                    if (ProgramProperties.StartWithSettings)
                        Setting.Load(Path.Combine(str_UserPath, "HIT.cfg"), "Default");
                    // Databases are copied into the user path before the directory properties are
                    // pointed at it.
                    Environments.CopyDatabases(str_UserPath, "Data");

                    //now the names and locations of the databases could be accessed
                    ProgramProperties.DatabaseDirectory = str_UserPath;
                    ProgramProperties.CustomDatabaseDirectory = str_UserPath;
                }
                catch (System.Exception ex)
                {
                    // Any failure while reading or applying the configuration ends the process
                    // with exit code 0.
                    System.Windows.Forms.MessageBox.Show("Access to Citrix configuration file failed:" + Environment.NewLine + ex.Message, "Error", MessageBoxButtons.OK , MessageBoxIcon.Error);
                    Environment.Exit(0);
                }
            }
        }

        private bool ConfigRemoteAccess_valdeVik()
        {
            // Only the two AEC modes are handled here; settings and custom databases go to
            // CommonApplicationData under the entry assembly's name, while the standard databases
            // stay beside the executable.
            if (ProgramProperties.ProgramMode == EProgramMode.AECProgram || ProgramProperties.ProgramMode == EProgramMode.AECReviewer)
            {
                string CurrentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                CurrentDirectory = Path.Combine(CurrentDirectory, Assembly.GetEntryAssembly().GetName().Name);
                if (!Directory.Exists(CurrentDirectory))
                    Directory.CreateDirectory(CurrentDirectory);
                if (ProgramProperties.StartWithSettings)
                    Setting.Load(Path.Combine(CurrentDirectory, "HIT.cfg"), "Default");

                ProgramProperties.DatabaseDirectory = new FileInfo(Assembly.GetExecutingAssembly().Location).DirectoryName;
                ProgramProperties.CustomDatabaseDirectory = CurrentDirectory;
                return true;
            }
            return false;
        }
        
        static private void ShowProgressWindow()
        {
            // ShowDialog runs this thread's own message loop until CloseProgressWindow closes the
            // window; only then is it disposed.
            ProgressWindow.ShowDialog();
            ProgressWindow.Dispose();
        }

        static private void InitializationFinalised(object sender, EventArgs e)
        {
            // This runs on the main UI thread, but the progress window belongs to the progress
            // thread, so Close is marshalled there. Load waits only until that thread has created
            // the window's handle, which BeginInvoke needs.
            _progressHandleCreated.WaitOne();
            // BeginInvoke does not wait for the close, so the main form's Load continues at once.
            ProgressWindow.BeginInvoke(new CloseProgressWindowDelegate(CloseProgressWindow));
        }

        static private void CloseProgressWindow()
        {
            ProgressWindow.Close();
        }


        #endregion

        #region delegate classes

        //methods for handling unhandled exceptions

        private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            // AddDataToException swallows its own errors, so saving the ExceptionInfo below still
            // happens.
            AddDataToException(e.ExceptionObject as Exception);
            SellaVia.ExceptionHandling.ExceptionInfo exci = new SellaVia.ExceptionHandling.ExceptionInfo(e.ExceptionObject as Exception);
            string str_Exception = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) + String.Format("\\{0} - ExceptionInfo.xml", "HIT");
            // In a remote environment the file goes to the database directory instead of
            // MyDocuments.
            if (!Environments.GetTypeOfRuntimeEnvironment().Equals("Local") && !ProgramProperties.StartWithoutRemoteProtocol)
                str_Exception = ProgramProperties.DatabaseDirectory + String.Format("\\{0} - ExceptionInfo.xml", "HIT");
            exci.Save(str_Exception);
        }

        public static void GlobalExceptionHandler(object sender, ThreadExceptionEventArgs e)
        {
            // Restoration data is saved first; any failure there is ignored so the exception
            // dialog is still shown.
            try
            {
                ((StructureData)HitData.GetInstance()).SaveRestoration();
            }
            catch (Exception) { }

            frmExceptionInfo fmExci = new frmExceptionInfo(new ExceptionInfo(e.Exception))
            {
                UnhandledException = true,
                ShowAppRestartCheckBox = true,
                ShowReportErrorLabel = true,
                ShowDebugButton = true
            };
            // The dialog is modal on the UI thread.
            fmExci.ShowDialog();
        }

        /// <summary>
        /// Adds stack and datacontext to exception
        /// </summary>
        /// <param name="ex"></param>
        private void AddDataToException(Exception ex)
        {
            try
            {
                // Stack is added before Position, so if building the data XML fails, the stack is
                // still attached.
                ex.Data.Add("Stack", SellaVia.Log.Logger.CurrentStackCustomizedLog());
                string str_data = ApplicationServices.getSingletonService<IDataElementService>().Root.GetDataXML(((IController)ApplicationServices.getSingletonService<IViewController>()).Model as IDataXMLValues);
                System.Xml.Linq.XDocument xdoc = new System.Xml.Linq.XDocument();
                // The XML is parsed and written back without formatting, so Position holds it as
                // one line.
                xdoc.Add(System.Xml.Linq.XElement.Parse(str_data));
                ex.Data.Add("Position", xdoc.ToString(System.Xml.Linq.SaveOptions.DisableFormatting));
            }
            catch { }
        }
        #endregion
        /// <summary>
        /// Used to marshal CloseProgressWindow onto the progress window's thread through
        /// BeginInvoke.
        /// </summary>
        protected delegate void CloseProgressWindowDelegate();
    }
}
