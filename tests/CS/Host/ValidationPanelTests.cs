using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using HIT.Contract;
using HIT.Services;
using HIT.Windows.Controls;
using Xunit;

namespace HIT.Tests.Host
{
    /// <summary>
    /// 047's main window behind the licence check, as Program.Main makes it after the splash: in an
    /// application domain of its own that reads 047's App.config (HIT.exe.config).
    /// </summary>
    public class ValidationPanelTests
    {
        /// <summary>
        /// Runs HIT.exe in a domain with 047's configuration up to the licence check (the splash offers
        /// the registration and is closed), then body on an STA thread; returns what body stored as
        /// "result" or throws what it failed with.
        /// </summary>
        private static string InHost(CrossAppDomainDelegate body)
        {
            var setup = new AppDomainSetup
            {
                ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                ConfigurationFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HIT.exe.config")
            };
            // The domain is not unloaded: Mono's X11 backend would go on calling back into it, and the test host crashes.
            var domain = AppDomain.CreateDomain("047", null, setup);
            foreach (CrossAppDomainDelegate step in new CrossAppDomainDelegate[] { StartToTheSplash, body })
            {
                Exception thrown = null;
                var thread = new Thread(() => { try { domain.DoCallBack(step); } catch (Exception ex) { thrown = ex; } });
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                Assert.True(thread.Join(120000));
                var failure = thrown?.ToString() ?? (string)domain.GetData("failure");
                if (failure != null) throw new Xunit.Sdk.XunitException(failure);
            }
            return (string)domain.GetData("result");
        }

        private static void StartToTheSplash()
        {
            new Thread(() =>
            {
                for (int i = 0; i < 300; i++)
                {
                    var splash = Application.OpenForms.OfType<HIT.Windows.frmSplashScreen>().FirstOrDefault();
                    if (splash != null && splash.Visible)
                    {
                        splash.Invoke(new MethodInvoker(splash.Close));
                        return;
                    }
                    Thread.Sleep(100);
                }
            }).Start();
            AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HIT.exe"));
        }

        private static Control Find(Control parent, Func<Control, bool> match)
        {
            if (match(parent)) return parent;
            return parent.Controls.Cast<Control>().Select(c => Find(c, match)).FirstOrDefault(c => c != null);
        }

        /// <summary>
        /// L = 0 in the Geometry page lists error 20160; back on the General page, activating it in the
        /// Validation panel (as a double-click or Enter does) selects the Geometry page and focuses L.
        /// </summary>
        private static void ActivateTheSlabLengthError()
        {
            Form main = null;
            var timer = new System.Windows.Forms.Timer { Interval = 500 };
            timer.Tick += (s, e) =>
            {
                timer.Stop();
                try
                {
                    var tabs = (TabControl)Find(main, c => c.Name == "TabControl1");
                    tabs.SelectedIndex = 1;
                    Application.DoEvents();
                    var length = Find(tabs, c => c.Name == "LNumEdit" && c.Visible);
                    length.Text = "0";
                    typeof(Control).GetMethod("OnValidated", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(length, new object[] { EventArgs.Empty });
                    tabs.SelectedIndex = 0;
                    Application.DoEvents();

                    var error = ApplicationServices.getSingletonService<IValidatingController>().MessageList.Single(m => m.ID == "20160");
                    var list = (ListView)Find(main, c => c is frmInputMessages).Controls[0];
                    var item = list.Items.Cast<ListViewItem>().Single(i => i.SubItems[1].Text == error.Text);
                    item.Selected = true;
                    item.Focused = true;
                    // What the list raises on a double-click or Enter on the item.
                    typeof(ListView).GetMethod("OnItemActivate", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(list, new object[] { EventArgs.Empty });
                    Application.DoEvents();
                    AppDomain.CurrentDomain.SetData("result", tabs.SelectedTab.Name + " " + length.Focused);
                }
                catch (Exception ex)
                {
                    AppDomain.CurrentDomain.SetData("failure", ex.ToString());
                }
                main.Close();
            };
            // Program.Main after the splash, with the settings in a file of its own.
            SellaVia.Setting.Load(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cfg"), "Default");
            ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\');
            ProgramProperties.CustomDatabaseDirectory = Path.Combine(Path.GetTempPath(), "HIT");
            Application.ThreadException += (s, e) => AppDomain.CurrentDomain.SetData("failure", e.Exception.ToString());
            main = new HIT.Windows.Host.frmMain();
            timer.Start();
            Application.Run(main);
        }

        [Fact]
        public void ActivatingAMessageInTheValidationPanelSelectsItsPageAndFocusesItsField()
        {
            Assert.Equal("GeometryTabPage True", InHost(ActivateTheSlabLengthError));
        }
    }
}
