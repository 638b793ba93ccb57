/*
 * Builds the HIT-HT family of elements for a WPF view. A background worker enumerates every type,
 * height and insulating-width combination and builds each element through a factory, giving it a
 * formatted title. It reports progress as it goes and hands the finished list back as the worker's
 * result. The elements are shown through a collection view of a dedicated type.
 */
using HIT.Data;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Data;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    /// <summary>
    ///     HIT-HT系列元器件视图模型。
    /// </summary>
    internal sealed class HitHtElementViewModel : Hit2ElementViewModel
    {
        public HitHtElementViewModel()
        {
            Header = "HIT-HT";
            Filter = new HitHtFilter();
        }

        protected override CollectionViewSource createElements()
        {
            var elements = new CollectionViewSource();
            ((ISupportInitialize)elements).BeginInit();
            // A CollectionViewSource accepts CollectionViewType only during initialization, so the
            // assignment is wrapped in the BeginInit/EndInit pair.
            elements.CollectionViewType = typeof(Hit2CollectionView);
            ((ISupportInitialize)elements).EndInit();
            return elements;
        }

        protected override void OnElementsLoading(object sender, DoWorkEventArgs e)
        {
            var backgroundWorker = (BackgroundWorker)sender;
            var notifier = new AutoNotifyPercent(backgroundWorker) { ProgressPercent = 0 };

            //获取所有器件。
            var elementList = new List<HitElementWrapper>();
            var i = 0;
            foreach (var element in CreateElements())
            {
                elementList.Add(element);
                i++;
                // Five types times twenty heights (16 to 35) times two widths gives 200 elements,
                // so 0.5 per element reaches 100 at the last one.
                notifier.ProgressPercent = (int)(0.5 * i);
            }

            // Cancellation is checked only once, after the whole enumeration. A cancelled run
            // leaves Result unset, but progress still ends at 100.
            e.Cancel = backgroundWorker.CancellationPending;
            if (e.Cancel == false)
                e.Result = elementList;
            notifier.ProgressPercent = 100;
        }

        /// <summary>
        ///     遍历数据库中的每个元器件。
        /// </summary>
        /// <returns></returns>
        private IEnumerable<HitElementWrapper> CreateElements()
        {
            var factory = new HtElementFactory();

            //对于不同规格插座。
            for (var type = 0x01; type <= 0x05; type++)
            {
                //10mm和15mm隔热垫片HT插座。
                for (var height = 0x10; height <= 35; height++)
                {
                    yield return CreateElement(factory, Contract.EInsulatingWidth.HP, type, height);
                    yield return CreateElement(factory, Contract.EInsulatingWidth.SP, type, height);
                }
            }
        }

        private HitElementWrapper CreateElement(HtElementFactory elementFactory,
            Contract.EInsulatingWidth insulatingWidth, int type, int height)
        {
            // For example, HP with type 1 and height 16 gives "HIT-HP HT1-16-010", and the SP
            // width prints 015 instead.
            var title = $"HIT-{insulatingWidth} HT{type}-{height:00}-{(insulatingWidth == Contract.EInsulatingWidth.HP ? 10 : 15):000}";
            // The factory receives ten times the height, so height 16 becomes 160.
            var element = elementFactory.Create(type, insulatingWidth, height * 10d);

            return HitElementWrapper.Create(title, element);
        }
    }
}
