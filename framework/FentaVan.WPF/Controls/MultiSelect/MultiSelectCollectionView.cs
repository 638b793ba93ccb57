using System.Collections;
using System.Collections.ObjectModel;
using System.Windows.Data;

namespace FentaVan.WPF.Controls.MultiSelect
{
    /// <summary>A collection view that also holds the items selected in a multi-selection list.</summary>
    public class MultiSelectCollectionView<T> : ListCollectionView
    {
        public MultiSelectCollectionView(IList list)
            : base(list)
        {
        }

        public ObservableCollection<T> SelectedItems { get; } = new ObservableCollection<T>();
    }
}
