/*
 * Supplies the texts for the Telerik RadDock's context menus and tab strip buttons. Each string id
 * the docking control asks for is mapped to an entry in this assembly's resources. The base
 * provider is never consulted, so its built-in texts are replaced completely.
 */
using HIT.Windows.Host.Properties;
using System;
using Telerik.WinControls.UI.Localization;

namespace HIT.Windows.Host
{
    // 041's HIT.Resources namespace would hide this assembly's resources.
    using Resources = HIT.Windows.Host.Properties.Resources;

    class HitDockLocalizationProvider : RadDockLocalizationProvider
    {
        public HitDockLocalizationProvider()
            : base()
        {
        }

        public override string GetLocalizedString(string id)
        {
            switch (id)
            {
                case "ContextMenuFloating": return Resources.Floating;
                case "ContextMenuDockable": return Resources.Dockable;
                case "ContextMenuTabbedDocument": return Resources.TabbedDocument;
                case "ContextMenuAutoHide": return Resources.AutoHide;
                case "ContextMenuHide": return Resources.Hide;
                case "ContextMenuClose": return Resources.Close;
                case "ContextMenuCloseAll": return Resources.CloseAll;
                case "ContextMenuCloseAllButThis": return Resources.CloseAllButThis;
                case "ContextMenuMoveToPreviousTabGroup": return Resources.MoveToPreviousTabGroup;
                case "ContextMenuMoveToNextTabGroup": return Resources.MoveToNextTabGroup;
                case "ContextMenuNewHorizontalTabGroup": return Resources.NewHorizontalTabGroup;
                case "ContextMenuNewVerticalTabGroup": return Resources.NewVerticalTabGroup;
                case "ToolTabStripCloseButton": return Resources.CloseWindow;
                case "ToolTabStripDockStateButton": return Resources.WindowState;
                // The unpin button reuses the AutoHide text, so it matches the context menu entry
                // with the same effect.
                case "ToolTabStripUnpinButton": return Resources.AutoHide;
                case "ToolTabStripPinButton": return Resources.Docked;
                case "DocumentTabStripCloseButton": return Resources.CloseDocument;
                case "DocumentTabStripListButton": return Resources.ActiveDocuments;
                // Any id not listed above gets an empty string, so a newly added RadDock id shows
                // no text until a case is added here.
                default: return String.Empty;
            }
        }
    }
}
