/*
 * Code-behind for a resource dictionary whose list views send PreviewKeyDown here; the handler
 * turns the current selection into element names, one per line, and places them on the clipboard
 * as text.
 */
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    public partial class AbstractElementView : ResourceDictionary
    {
        public AbstractElementView()
        {
            InitializeComponent();
        }
        /// <summary>
        /// 响应PreviewKeyDown，实现ctr+c为剪贴板方式复制数据；
        /// </summary>
        private void ListView_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            ListView listView = sender as ListView;
            // Modifiers must equal Control exactly, so Ctrl+Shift+C or Ctrl+Alt+C is ignored.
            if (e.Key == Key.C && Keyboard.Modifiers == ModifierKeys.Control)
            {
                // An empty selection leaves the clipboard unchanged.
                if (listView.SelectedItems.Count == 0)
                {
                    return;
                }
                List<string> selectedItems = new List<string>();
                StringBuilder stringBuilder = new StringBuilder();
                foreach (var item in listView.SelectedItems)
                {
                    // Every selected item must implement IHitElementWrapper, or this cast throws.
                    IHitElementWrapper wrapper = (IHitElementWrapper)item;
                    selectedItems.Add(wrapper.Name);
                }
                selectedItems.ForEach(n =>
                {
                    // Selecting A then B yields "A", newline, "B", newline, with a trailing line
                    // break.
                    stringBuilder.AppendLine(n.ToString());
                });
                try
                {
                    // SetData throws COMException when another process holds the clipboard, so the
                    // user is told to retry.
                    Clipboard.SetData(DataFormats.Text, stringBuilder.ToString());
                }
                catch (COMException)
                {
                    MessageBox.Show("Sorry, unable to copy surveys to the clipboard." + " " +
                        "Try again.");
                }
            }
        }
    }
}
