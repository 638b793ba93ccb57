using FentaVan.WPF.Controls;
using HIT.Options.Properties;
using HIT.Options.Services;
using HIT.Windows.Commands;
using System;
using System.Windows;

namespace HIT.Options
{
    /// <summary>
    /// View model of the options window: the labels, the option values of the service (edited in
    /// place; OptionsService rolls them back unless the window closes with OK) and the commands.
    /// </summary>
    internal class OptionWindowViewModel : AbstractViewModel, IDisposable
    {
        public OptionWindowViewModel(OptionsService optionService)
        {
            OptionService = optionService;
            Colors = new Options2DViewModel(optionService);
            OKCommand = new ActionCommand(p => ((Window)p).DialogResult = true) { DisplayText = Resources.OK };
            DefaultAllCommand = new ActionCommand(p => optionService.SetDefault()) { DisplayText = Resources.DefaultAll };
            SetDefaultCommand = new SetDefaultCommand();
        }

        public OptionsService OptionService { get; }

        /// <summary>The labels of the colour options (the same for the 2D and the 3D page).</summary>
        public Options2DViewModel Colors { get; }

        public string Common => Resources.Common;
        public string UpdateOnStart => Resources.UpdateOnStart;
        public string SetMeasurementsOnDesignCodeChange => Resources.SetMeasurementsOnDesignCodeChange;
        public string MaxUtilization => Resources.MaxUtilization;
        public string Printing => Resources.Printing;
        public string FontFamily => Resources.FontFamily;
        public string FontSize => Resources.FontSize;
        public string Cancel => Resources.Cancel;

        public ActionCommand OKCommand { get; }
        public ActionCommand DefaultAllCommand { get; }

        /// <summary>Sets the option given as parameter to its default.</summary>
        public SetDefaultCommand SetDefaultCommand { get; }

        public void Dispose()
        {
        }
    }
}
