// Stand-in for the registration dialog of the maker's licence library SellaVia.SoftRegAuto. It
// shows that the copy is not registered; a key entered is checked by SellaVia.SoftReg, which
// accepts none, so the UnLock and Start events are never raised.
using System;
using System.Globalization;
using System.Windows.Forms;
using SellaVia.SoftReg;

namespace SellaVia.SoftRegAuto
{
    public class EventArgs_String : EventArgs
    {
        public EventArgs_String(string value)
        {
            String_Value = value;
        }

        public string String_Value { get; }
    }

    public delegate void LanguageChangedEventHandler(EventArgs_String e);

    /// <summary>The values the registration shares with its starter.</summary>
    public class Common
    {
    }

    public class frmRegistration : Form
    {
        private readonly IHDSoftReg m_softReg;
        private readonly Label m_status = new Label { Dock = DockStyle.Top, Height = 40 };
        private readonly TextBox m_requestKey = new TextBox { Dock = DockStyle.Top, ReadOnly = true };
        private readonly TextBox m_answerKey = new TextBox { Dock = DockStyle.Top };
        private readonly Button m_check = new Button { Dock = DockStyle.Top };

        public frmRegistration(IHDSoftReg softReg, bool embedded, bool showStart, bool showCheck, bool showLanguage, string programName3rdParty)
        {
            m_softReg = softReg;
            FormBorderStyle = embedded ? FormBorderStyle.None : FormBorderStyle.FixedDialog;
            Width = 420;
            Height = 200;
            m_check.Visible = showCheck;
            Controls.AddRange(new Control[] { m_check, m_answerKey, m_requestKey, m_status });
            m_requestKey.Text = softReg?.Requestkey ?? string.Empty;
            m_check.Click += (sender, e) =>
            {
                if (m_softReg != null && m_softReg.Check(m_answerKey.Text))
                {
                    m_softReg.Save();
                    UnLock?.Invoke(this, EventArgs.Empty);
                }
                else
                {
                    m_status.Text = "The key was not accepted. This copy is not registered.";
                }
            };
            RefreshText(CultureInfo.CurrentUICulture);
        }

        public event EventHandler UnLock;
#pragma warning disable CS0067 // raised only after an unlock, which this stand-in never grants
        public event EventHandler Start;
        public event LanguageChangedEventHandler OnLanguageChanged;
#pragma warning restore CS0067

        public void RefreshText(CultureInfo culture)
        {
            Text = "Registration";
            m_status.Text = "This copy is not registered.";
            m_check.Text = "Check key";
        }
    }
}
