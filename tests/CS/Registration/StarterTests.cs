using System;
using System.Threading;
using System.Windows.Forms;
using SellaVia.SoftRegAuto.MiviRia;
using Xunit;

namespace HIT.Tests.Registration
{
    public class StarterTests
    {
        // As Start.Main runs it: the starter form under Application.Run, then Common's return code
        // is the exit code. The licence is not registered, so the registration form is embedded and
        // the starter stays open until it is closed (here by its OK button).
        [Theory]
        [InlineData("HB", 9999)]
        [InlineData("XY", 0)]
        public void UnregisteredLicenceShowsRegistrationAndGivesExitCode(string thirdParty, int expected)
        {
            bool registrationShown = false;
            int exitCode = 1;
            var thread = new Thread(() =>
            {
                var starter = new frmStarter(Tuple.Create("F2D", "GEN_KEY_PLACEHOLDER", thirdParty));
                starter.Shown += (s, e) =>
                {
                    var panel = starter.Controls.Find("RegistrationPanel", false)[0];
                    registrationShown = panel.Visible && panel.Controls[2] is SellaVia.SoftRegAuto.frmRegistration registration && registration.Visible;
                    ((Button)starter.Controls.Find("ButtonOK", true)[0]).PerformClick();
                };
                Application.Run(starter);
                exitCode = Common.GetInstance().ReturnCode;
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            Assert.True(thread.Join(TimeSpan.FromSeconds(60)), "the starter did not close");

            Assert.True(registrationShown);
            Assert.Equal(expected, exitCode);
        }
    }
}
