/*
 * Checks the dock localization provider that replaces the Telerik default: the unpin button's id
 * reads the AutoHide resource, and an id without a case of its own gives an empty string.
 */
using HIT.Windows.Host;
using HostResources = HIT.Windows.Host.Properties.Resources;
using Telerik.WinControls.Localization;
using Telerik.WinControls.UI.Localization;
using Xunit;

namespace HIT.Tests.Host
{
    public class HitDockLocalizationProviderTests
    {
        [Fact]
        public void TheUnpinButtonOfADockTabReadsTheAutoHideCaption()
        {
            // CurrentProvider is static, so this provider stays in force for the rest of the
            // process.
            LocalizationProvider<RadDockLocalizationProvider>.CurrentProvider = new HitDockLocalizationProvider();

            Assert.Equal(HostResources.AutoHide, LocalizationProvider<RadDockLocalizationProvider>.CurrentProvider.GetLocalizedString("ToolTabStripUnpinButton"));
        }

        [Fact]
        public void AnIdWithoutItsOwnCaseGetsAnEmptyCaptionNotTheLibraryText()
        {
            Assert.Equal(string.Empty, new HitDockLocalizationProvider().GetLocalizedString("ContextMenuPin"));
        }
    }
}
