/*
 * Collection view type for the HIT element lists, adding multi-selection over IHitElementWrapper
 * items of the given list.
 */
using System.Collections;

using FentaVan.WPF.Controls.MultiSelect;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    public class Hit2CollectionView : MultiSelectCollectionView<IHitElementWrapper>
    {
        public Hit2CollectionView(IList list)
            : base(list)
        {
        }
    }
}
