/*
 * Main trims the command-line arguments and picks three codes from them, then CallMainProgram runs
 * frmStarter with those codes as the application's main form. Three arguments are always stored as
 * given. With four, the first is skipped, and the other three are used only if the second is
 * exactly three characters long. Common is a process-wide singleton whose ReturnCode frmStarter
 * writes during its check, and that value becomes the exit code whenever a form was run. Without
 * usable codes a message is shown and -1 is returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace SellaVia.SoftRegAuto.MiviRia
{
    /// <summary>
    /// Holds one shared return code; GetInstance creates the single instance lazily, so every
    /// caller gets the same object.
    /// </summary>
    public class Common
    {
        private static Common _Common;
        private int _ReturnCode;
        /// <summary>
        /// Serialises the null check and creation in GetInstance so two threads cannot both see
        /// null and build two instances.
        /// </summary>
        private static System.Threading.Mutex _Mutex = new System.Threading.Mutex();

        public int ReturnCode
        {
            get { return _ReturnCode; }
            set { _ReturnCode = value; }
        }

        public static Common GetInstance()
        {
            // WaitOne blocks until the mutex is free; the finally releases it even if the
            // constructor throws.
            _Mutex.WaitOne();

            try
            {
                if (_Common == null)
                {
                    _Common = new Common();
                }
            }
            finally
            {
                _Mutex.ReleaseMutex();
            }

            return _Common;
        }

        private Common()
        {
            // -99 is what Start returns if nothing assigns ReturnCode before it is read.
            _ReturnCode = -99;
        }
    }

    public sealed class Start
    {
        /// <summary>
        /// Exit code of the process, set by Main or CallMainProgram and returned from Main.
        /// </summary>
        private static int _ReturnCode = 0;
        private static Tuple<string, string, string> _Codes = null;
        /// <summary>
        /// Same instance frmStarter writes its check result into.
        /// </summary>
        private static Common _Common = Common.GetInstance();

        public Start()
        {
        }

        [STAThread()]
        public static int Main(string[] Argumente)
        {
            //Initialisiere die Argumente
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            IList<string> varArgumente = new List<string>();
            // With no arguments the switch is skipped, _Codes stays null, and CallMainProgram
            // reports the missing data and returns -1.
            if (Argumente.Length > 0)
            {
                for (int i = 0, loopTo = Argumente.Length - 1; i <= loopTo; i++)
                {
                    varArgumente.Add(Argumente[i].ToString().Trim());
                }

                //Prüft die Argument
                switch (varArgumente.Count)
                {
                    case 3: //Normaler Start des Programms
                        {
                            // The three arguments are stored either way; a first argument that is
                            // empty or not three characters long only adds a warning listing the
                            // values and sets -3, which CallMainProgram later replaces with the
                            // shared code.
                            if (!string.IsNullOrEmpty(varArgumente[0]) && varArgumente[0].Length == 3)
                            {
                                _Codes = Tuple.Create(varArgumente[0], varArgumente[1], varArgumente[2]);
                            }
                            else
                            {
                                _Codes = Tuple.Create(varArgumente[0], varArgumente[1], varArgumente[2]);
                                var msg = "Please check your start arguments.";
                                MessageBox.Show(string.Format("{0}{1}{2}Found arguments:{3}{4}{5}{6}{7}{8}{9}{10}{11}{12}", msg, Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine, _Codes.Item1, Environment.NewLine, Environment.NewLine, _Codes.Item2, Environment.NewLine, Environment.NewLine, _Codes.Item3, Environment.NewLine), "DALNONO - Software Registrierung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                _ReturnCode = -3;
                            }

                            break;
                        }

                    case 4: // Start des Programms aus dem HB Kalkulator heraus
                        {
                            // The first argument is ignored here. If the second is empty or not
                            // three characters, _Codes stays null and the run ends with -1.
                            // Example: {x, ABC, p, q} yields (ABC, p, q).
                            if (!string.IsNullOrEmpty(varArgumente[1]) && varArgumente[1].Length == 3)
                            {
                                _Codes = Tuple.Create(varArgumente[1], varArgumente[2], varArgumente[3]);
                            }

                            break;
                        }

                    default:
                        {
                            MessageBox.Show(string.Format("Found {0} Parameters.{1}{2}The software registration cannot be started without the passing of the correct corresponding arguments for this program.", varArgumente.Count, Environment.NewLine, Environment.NewLine), "DALNONO - Software Registrierung", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            // Reached for any count other than three or four; _Codes stays null,
                            // so CallMainProgram shows a second message and its -1 is what Main
                            // returns.
                            _ReturnCode = -2;
                            break;
                        }
                }
            }

            return CallMainProgram();
        }

        private static int CallMainProgram()
        {
            if (_Codes != null)
            {
                // The constructor already performs the check and may close the form, so it runs
                // before Application.Run and outside the try.
                var fStarter = new frmStarter(_Codes);
                try
                {
                    // Blocks until the form closes; ExitCode is read afterwards.
                    Application.Run(fStarter);
                    _ReturnCode = fStarter.ExitCode;
                }
                catch (ObjectDisposedException)
                {
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("{0}{1}{2}Found arguments:{3}{4}{5}{6}{7}{8}{9}", ex.Message, Environment.NewLine, Environment.NewLine, Environment.NewLine, _Codes.Item1, Environment.NewLine, _Codes.Item2, Environment.NewLine, _Codes.Item3, Environment.NewLine), "DALNONO - Software Registrierung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    _ReturnCode = -1;
                }
                finally
                {
                    // Runs on every path through the try, so the result is always
                    // Common.ReturnCode, replacing the form's ExitCode or the -1 above.
                    _ReturnCode = _Common.ReturnCode;
                }
            }
            else
            {
                var msg = "The software registration cannot be started without the passing of the corresponding data for this program.";
                MessageBox.Show(string.Format("{0}{1}{2}", msg, Environment.NewLine, Environment.NewLine), "DALNONO - Software Registrierung", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                _ReturnCode = -1;
            }

            return _ReturnCode;
        }
    }
}
