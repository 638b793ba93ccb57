using System;
using System.Collections.Generic;
using System.Configuration;
using System.Drawing;
using System.IO;
using HIT.Contract;
using HIT.Options;
using SellaVia;
using Xunit;

namespace HIT.Tests.Options
{
    /// <summary>
    /// 040's options as OptionsService makes them: the Options config section (OptionsConfigHandler)
    /// gives each entry with the stored setting or its default, OptionFactory turns the entries into
    /// the option groups. The service itself cannot be created under Mono (its 3D colours are WPF
    /// colours), so the tests stop at the groups it builds.
    /// </summary>
    [Collection("Setting")]
    public class OptionsServiceTests
    {
        private static Dictionary<string, IOptionReference> ReadSection()
        {
            ConfigurationManager.RefreshSection("Options");
            return (Dictionary<string, IOptionReference>)ConfigurationManager.GetSection("Options");
        }

        [Fact]
        public void TheOptionsSectionGivesTheConfiguredDefaults()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cfg");
            Setting.Load(file, "Default");
            var options = ReadSection();
            var factory = new OptionFactory();

            var view2D = new Options2D(factory, options);
            var printing = new OptionsPrinting(factory, options);
            var printexport = factory.create<bool>(options, "PrintexportAllowedWhenHighDPI");

            Assert.Equal(Color.FromArgb(255, 240, 240, 240), view2D.BackgroundColorOption.Value);
            Assert.Equal(7.5f, printing.FontSize.Value);
            Assert.Equal("Arial", printing.FontFamily.Value);
            Assert.True(printexport.Value);
            // An option the section does not list starts empty.
            Assert.Equal(Color.Empty, view2D.SlabColorOption.Value);

            view2D.BackgroundColorOption.Value = Color.Red;
            printing.FontSize.Value = 12f;
            view2D.SetDefault();
            printing.SetDefault();
            Assert.Equal(Color.FromArgb(255, 240, 240, 240), view2D.BackgroundColorOption.Value);
            Assert.Equal(7.5f, printing.FontSize.Value);
        }

        [Fact]
        public void SavedOptionsComeBackAfterReloading()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cfg");
            try
            {
                Setting.Load(file, "Default");
                // Stored as OptionsService.saveSettings stores them: section "Option", key "<group>.<property>",
                // 2D colours through the colour converter, other values as invariant text.
                Setting.SetValue("Option", "Options2D.BackgroundColorOption", new ColorConverter().ConvertToInvariantString(Color.FromArgb(255, 10, 20, 30)));
                Setting.SetValue("Option", "Printing.FontSize", 9.5f.ToString(System.Globalization.CultureInfo.InvariantCulture));
                Setting.Save();
                Setting.Load(file, "Default");

                var options = ReadSection();
                var factory = new OptionFactory();
                var view2D = new Options2D(factory, options);
                var printing = new OptionsPrinting(factory, options);

                Assert.Equal(Color.FromArgb(255, 10, 20, 30).ToArgb(), view2D.BackgroundColorOption.Value.ToArgb());
                Assert.Equal(9.5f, printing.FontSize.Value);
                view2D.SetDefault();
                Assert.Equal(Color.FromArgb(255, 240, 240, 240), view2D.BackgroundColorOption.Value);
            }
            finally
            {
                File.Delete(file);
                ReadSection();
            }
        }
    }
}
