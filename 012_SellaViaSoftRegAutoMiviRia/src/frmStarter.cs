/*
 * Runs the registration check for the three codes passed from Start. The constructor lays out the
 * controls, creates the registration object from the codes and checks it at once. If
 * CheckFromSettings fails or fewer than 30 days remain, the registration form is embedded in
 * RegistrationPanel. Whenever 30 or more days remain, the window closes itself before it is shown.
 * The resulting code, or -999 on an error, goes to the shared Common instance. Closing the window,
 * by OK or by the registration form's Start event, ends Application.Run in Start.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ISoftRegAuto_frmRegistration = SellaVia.SoftRegAuto.frmRegistration;
using ISoftRegAuto_Common = SellaVia.SoftRegAuto.Common;
using System.ComponentModel.Design;
using System.Drawing.Printing;
using System.Linq.Expressions;
using System.Windows.Forms.VisualStyles;
using Microsoft.VisualBasic;


namespace SellaVia.SoftRegAuto.MiviRia
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
    public class frmStarter : Form
    {
        /// <summary>
        /// Registration object from SRFactory; every check and the returned day count come from it.
        /// </summary>
        private SellaVia.SoftReg.IHDSoftReg3rdParty _ISoftReg = null;
        /// <summary>
        /// Used twice: below it the registration form is embedded, and at or above it the starter
        /// closes itself.
        /// </summary>
        private int _LimitRemainingDays = 30;
        private Tuple<string, string, string> _Codes = null;
        private Common _Common = Common.GetInstance();
        /// <summary>
        /// Copy of the shared return code, exposed through ExitCode after Application.Run ends.
        /// </summary>
        private int _ExitCode = 0;

        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Panel RegistrationPanel;
        internal System.Windows.Forms.Panel PanelButton;
        internal System.Windows.Forms.Button ButtonOK;
        internal System.Windows.Forms.PictureBox picLogo;
        internal System.Windows.Forms.Label lblAction;

        public int ExitCode
        {
            get { return _ExitCode; }
        }

        public frmStarter(Tuple<string, string, string> Codes_)
        {
            // Controls must exist before DoWork, because CheckVersionLimit hides and fills them.
            InitializeComponent();
            _Codes = Codes_;
            DoWork();
        }

        private void DoWork()
        {
            // The three codes are passed in the order Start collected them.
            _ISoftReg = SellaVia.SoftReg.SRFactory.SoftReg(_Codes.Item1, _Codes.Item2, _Codes.Item3);
            CheckVersionLimit();
        }

        private void CheckVersionLimit()
        {
            // Stays 0 if the check throws, so the closing step below is skipped and the window
            // stays open.
            int RemainingDaysCount = default;
            try
            {
                if ((!_ISoftReg.CheckFromSettings() | _ISoftReg.RemainingTerm < _LimitRemainingDays) && _ISoftReg != null)
                {
                   picLogo.Visible = false;
                   lblAction.Visible = false;

                    // Docked as a child of RegistrationPanel, taking the place of the hidden logo
                    // and label.
                    ISoftRegAuto_frmRegistration fRegistration = new ISoftRegAuto_frmRegistration(_ISoftReg, true, false, true, false, _Codes.Item3);
                    DockWinFormIntoContainerControl(fRegistration, RegistrationPanel);
                    
                    RegistrationPanel.Visible = true;
                    RegistrationPanel.BringToFront();

                   // ..wenn das UnLock-Ereignis von frmRegistration ausgelöst wird..
                   fRegistration.UnLock += SplashRegistration_UnLock;
                   // The embedded form's Start event closes the starter the same way the OK button
                   // does.
                   fRegistration.Start += ButtonOK_Click;

                   fRegistration.Show();
                }

                bool _IsDateOk = _ISoftReg.IsDateOk;
                bool _IsOk = _ISoftReg.IsOk;
                bool _IsKeysOk = _ISoftReg.IsKeysOk;

                RemainingDaysCount = _ISoftReg.RemainingTerm;
                // Storing the mapped code in Common makes it the value Start returns from Main.
                _Common.ReturnCode = GetExitCode(_ISoftReg);
                _ExitCode = _Common.ReturnCode;
            }
            catch (System.Exception ex)
            {
                // -999 reaches Main through Common and marks a failed check.
                _Common.ReturnCode = -999;
                var msg = "Sorry, an error has occurred.";
                MessageBox.Show(string.Format("{0}{1}{2}{3}{4}", msg, Environment.NewLine, Environment.NewLine, ex.Message, Environment.NewLine), "Dalnono Software Registration", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                Update();
            }

            // Example: with 45 days left the form hides and closes inside its constructor; with 10
            // it stays open for registration.
            if (RemainingDaysCount >= _LimitRemainingDays)
            {
                Hide();
                base.Close();
            }
        }

        /// <summary>
        /// Returns the remaining term, except that a term of 0 or less for the third-party program
        /// named "HB" gives 9999, and a null object gives 0. Example: 12 gives 12; -3 gives -3, or
        /// 9999 when the program name is HB.
        /// </summary>
        private int GetExitCode(SellaVia.SoftReg.IHDSoftReg3rdParty _ISoftReg)
        {
            int _ret;
            if (_ISoftReg != null)
            {
                int RemainingDays = _ISoftReg.RemainingTerm;
                if (RemainingDays <= 0)
                {
                    if (!string.IsNullOrEmpty(_ISoftReg.ProgramName3rdParty) && _ISoftReg.ProgramName3rdParty.Equals("HB"))
                    {
                        _ret = 9999;
                    }
                    else
                    {
                        _ret = _ISoftReg.RemainingTerm;
                    }
                }
                else if (RemainingDays >= 1 && RemainingDays <= 4)
                {
                    _ret = _ISoftReg.RemainingTerm;
                }
                else if (RemainingDays >= 5 && RemainingDays <= 30)
                {
                    _ret = _ISoftReg.RemainingTerm;
                }
                else if (RemainingDays > 30)
                {
                    _ret = _ISoftReg.RemainingTerm;
                }
                else
                {
                    _ret = 0;
                }
            }
            else
            {
                _ret = 0;
            }

            return _ret;
        }

        // DockWinFormIntoContainerControl nimmt ein Formular und ein ContainerControl auf und dockt das Form auf das ContainerControl.
        public static void DockWinFormIntoContainerControl(Form WinForm_, Control ContainerControl_)
        {
            string ContainerControlName_ = ContainerControl_.Name.ToString();

            // A form must stop being top-level before it can be added as a child control; no
            // border and Fill docking make it cover the whole container.
            WinForm_.FormBorderStyle = FormBorderStyle.None;
            WinForm_.TopLevel = false;
            WinForm_.Dock = DockStyle.Fill;
            ContainerControl_.Controls.Add(WinForm_);
        }

        //Neu: Sobald der Product-Key richtig ist, wird diese Methode aufgerufen.
        private void SplashRegistration_UnLock(object sender, EventArgs e)
        {
            // ..blenden Sie das Registrierungsformular aus
            RegistrationPanel.Visible = false;

            // ... und ermöglichen Sie dem Benutzer, die Anwendung zu sehen
            ButtonOK.Visible = true;

           // Invalidation des gesamten Splashscreens löst Neuanstrich aus
           this.Invalidate();
        }

        /// <summary>
        /// Schließt das Starter-Programm
        /// </summary>
        private void ButtonOK_Click(object sender, EventArgs e)
        {
            // Also subscribed to the registration form's Start event; closing the main form ends
            // Application.Run in Start.CallMainProgram, which then reads ExitCode.
            Close();
        }

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Base disposal runs in finally even if disposing components throws.
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// The logo and the "No action is required." label sit inside RegistrationPanel, which
        /// CheckVersionLimit reuses for the registration form; the OK panel is docked at the bottom
        /// and wired to ButtonOK_Click.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmStarter));
            this.RegistrationPanel = new System.Windows.Forms.Panel();
            this.picLogo = new System.Windows.Forms.PictureBox();
            this.lblAction = new System.Windows.Forms.Label();
            this.PanelButton = new System.Windows.Forms.Panel();
            this.ButtonOK = new System.Windows.Forms.Button();
            this.RegistrationPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picLogo)).BeginInit();
            this.PanelButton.SuspendLayout();
            this.SuspendLayout();
            // 
            // RegistrationPanel
            // 
            this.RegistrationPanel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.RegistrationPanel.AutoSize = true;
            this.RegistrationPanel.BackColor = System.Drawing.SystemColors.Window;
            this.RegistrationPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.RegistrationPanel.Controls.Add(this.picLogo);
            this.RegistrationPanel.Controls.Add(this.lblAction);
            this.RegistrationPanel.Location = new System.Drawing.Point(0, 0);
            this.RegistrationPanel.Name = "RegistrationPanel";
            this.RegistrationPanel.Size = new System.Drawing.Size(540, 451);
            this.RegistrationPanel.TabIndex = 0;
            // 
            // picLogo
            // 
            this.picLogo.BackgroundImage = My.Resources.Resources.Dalnono_MELTETIX_Logo_96dpi_110x85;
            this.picLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.picLogo.Location = new System.Drawing.Point(170, 164);
            this.picLogo.Name = "picLogo";
            this.picLogo.Size = new System.Drawing.Size(199, 132);
            this.picLogo.TabIndex = 1;
            this.picLogo.TabStop = false;
            // 
            // lblAction
            // 
            this.lblAction.AutoSize = true;
            this.lblAction.Font = new System.Drawing.Font("Segoe UI", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAction.Location = new System.Drawing.Point(165, 333);
            this.lblAction.Name = "lblAction";
            this.lblAction.Size = new System.Drawing.Size(204, 25);
            this.lblAction.TabIndex = 0;
            this.lblAction.Text = "No action is required.";
            // 
            // PanelButton
            // 
            this.PanelButton.Controls.Add(this.ButtonOK);
            this.PanelButton.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.PanelButton.Location = new System.Drawing.Point(0, 447);
            this.PanelButton.Name = "PanelButton";
            this.PanelButton.Size = new System.Drawing.Size(543, 66);
            this.PanelButton.TabIndex = 1;
            // 
            // ButtonOK
            // 
            this.ButtonOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.ButtonOK.Location = new System.Drawing.Point(449, 24);
            this.ButtonOK.Name = "ButtonOK";
            this.ButtonOK.Size = new System.Drawing.Size(82, 30);
            this.ButtonOK.TabIndex = 0;
            this.ButtonOK.Text = "OK";
            this.ButtonOK.UseVisualStyleBackColor = true;
            this.ButtonOK.Click += new System.EventHandler(this.ButtonOK_Click);
            // 
            // frmStarter
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ClientSize = new System.Drawing.Size(543, 513);
            this.Controls.Add(this.PanelButton);
            this.Controls.Add(this.RegistrationPanel);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmStarter";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Starter - DALNONO Software Registration";
            this.RegistrationPanel.ResumeLayout(false);
            this.RegistrationPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picLogo)).EndInit();
            this.PanelButton.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
