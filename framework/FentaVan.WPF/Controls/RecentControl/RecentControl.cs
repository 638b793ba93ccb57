using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;

namespace FentaVan.WPF.Controls.RecentControl
{
    /// <summary>
    /// Lists the files opened last, as the settings keep them (section LoadSave, key RecentFiles,
    /// separated by "|"): the file name, and below it the folder.
    /// </summary>
    public class RecentControl : UserControl
    {
        public void InitializeComponent()
        {
            var list = new StackPanel { Margin = new Thickness(8) };
            var stored = SellaVia.Setting.GetValue("LoadSave", "RecentFiles", string.Empty);
            foreach (var file in stored.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries))
            {
                list.Children.Add(new TextBlock { Text = Path.GetFileName(file), FontWeight = FontWeights.Bold, Margin = new Thickness(0, 6, 0, 0) });
                list.Children.Add(new TextBlock { Text = Path.GetDirectoryName(file), ToolTip = file });
            }
            Content = new ScrollViewer { Content = list, VerticalScrollBarVisibility = ScrollBarVisibility.Auto };
        }
    }
}
