namespace HIT.Windows.Host
{
    partial class frmMain
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private Telerik.WinControls.UI.RadRibbonBar radRibbonBar1;
        private Telerik.WinControls.UI.Docking.RadDock radDock1;
        private Telerik.WinControls.UI.Docking.DocumentContainer documentContainer1;
        private Telerik.WinControls.Themes.Office2010BlackTheme office2010BlackTheme1;
        private Telerik.WinControls.UI.RibbonTab ribbonTab1;
        private Telerik.WinControls.UI.RibbonTab ribbonTab2;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroup1;
        private Telerik.WinControls.UI.RadSplitButtonElement radSplitButtonElementPrint;
        private Telerik.WinControls.UI.RadSplitButtonElement radSplitButtonElementPreView;
        private Telerik.WinControls.Themes.Office2010SilverTheme office2010SilverTheme1;
        private Telerik.WinControls.Themes.Office2010BlueTheme office2010BlueTheme1;
        private Telerik.WinControls.UI.RadRibbonBarBackstageView radRibbonBarBackstageView1;
        private Telerik.WinControls.UI.BackstageButtonItem backstageButtonItem_Save;
        private Telerik.WinControls.UI.BackstageButtonItem backstageButtonItem_SaveAs;
        private Telerik.WinControls.UI.BackstageButtonItem backstageButtonItem_Open;
        private Telerik.WinControls.UI.BackstageViewPage backstageViewPage1;
        private Telerik.WinControls.UI.BackstageTabItem backstageTabItem1;
        private Telerik.WinControls.UI.BackstageButtonItem backstageButtonItem_New;
        private Telerik.WinControls.UI.BackstageButtonItem backstageButtonItem_Close;
        private System.Windows.Forms.Panel recentFilePanel;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroupSystem;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase2;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase3;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase4;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase5;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase6;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementPagesettings;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementPartsList;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementTenderSpecification;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementPrintExport;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase1_1;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase1_2;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonCase1_3;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroup2;
        private Telerik.WinControls.UI.RadDropDownButtonElement radDropDownButtonTheme;
        private Telerik.WinControls.Themes.HighContrastBlackTheme highContrastBlackTheme1;
        private Telerik.WinControls.UI.RadSplitButtonElement radSplitButtonElementDefaultLayout;
        private Telerik.WinControls.Themes.VisualStudio2012DarkTheme visualStudio2012DarkTheme1;
        private Telerik.WinControls.Themes.VisualStudio2012LightTheme visualStudio2012LightTheme1;
        private Telerik.WinControls.Themes.Windows8Theme windows8Theme1;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroup3;
        private Telerik.WinControls.UI.RadSplitButtonElement radSplitButtonHelp;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementRegistration;
        private Telerik.WinControls.UI.RadToggleButtonElement radSplitButtonProject;
        private Telerik.WinControls.UI.RadStatusStrip radStatusStrip1;
        private Telerik.WinControls.UI.RadProgressBarElement radProgressBarElementCalculation;
        private Telerik.WinControls.UI.RadLabelElement radLabelElement1;
        private Telerik.WinControls.UI.RadLabelElement radLabelElementSlabLinearUnit;
        private Telerik.WinControls.UI.RadLabelElement radLabelElementMainLinearUnit;
        private Telerik.WinControls.UI.RadLabelElement radLabelElementDesignCode;
        private Telerik.WinControls.UI.RadContextMenu radContextMenu1;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementDXFGraphic;
        private Telerik.WinControls.UI.RadDropDownButtonElement radDropDownButtonElementPlugIns;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroupPlusVersion;
        private Telerik.WinControls.UI.RadCheckBoxElement radCheckBoxElementPlusVersion;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementPlusVersion;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroup4;
        private Telerik.WinControls.UI.RadDropDownButtonElement radDropDownButtonElementDesignCode;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroupInsulatingWidth;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonElementHP;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonElementSP;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroup5;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementCalculation;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementClearResults;
        private Telerik.WinControls.UI.RadDropDownButtonElement radDropDownButtonElementView;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement_QuickAccessLoad;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement_QuickAccessSave;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement_QuickAccessPreView;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement_QuickAccessPrint;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementApplyPosition;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement_QuickAccessPartsList;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement_QuickAccessPrintExport;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroup6;
        private Telerik.WinControls.UI.RadToggleButtonElement radButtonElementPosition;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroup7;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButton2ndBearingway;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementOptions;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement1;
        private Telerik.WinControls.UI.RadButtonElement radButtonElement2;
        private Telerik.WinControls.UI.RadDropDownButtonElement radDropDownButtonLanguage;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementPartCommunity;
        private Telerik.WinControls.UI.RadButtonElement radButtonPSIValues;
        private Telerik.WinControls.UI.RadButtonElement radButtonElementDxfExport;
        private Telerik.WinControls.UI.RadRibbonBarGroup radRibbonBarGroupBalcony;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonElementConcrete;
        private Telerik.WinControls.UI.RadToggleButtonElement radToggleButtonElementSteel;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
