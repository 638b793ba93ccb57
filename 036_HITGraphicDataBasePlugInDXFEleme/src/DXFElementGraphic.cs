/*
 * Builds the catalogue window on the first Activate and, until it is closed, only brings it to the
 * front on later calls. Each tab pairs a view model with a view: AddTab gives the view model the
 * graphic services, the design code and the database file name, and keeps the last two current
 * through the design-code wrapper's change event. Closing the window clears the window field, so
 * the next Activate builds a new window and wrapper, and turns off the wrapper's StrongAttached.
 */
using System.Windows;
using System.Windows.Controls;
using SellaVia.Common;
using HIT.Contract;
using HIT.Data.Graphic;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Util;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic
{
    /// <summary>
    /// The plug-in the host loads by the class name "DXFElementGraphic": Activate opens the catalogue
    /// browser window (HIT, height offset, HIT-HT and HIT-SC tabs) on the current design code's database.
    /// </summary>
    public sealed class DXFElementGraphic : IPlugIn
    {
        private Window m_window;
        private DesignCodeServiceWrapper m_designCode;

        public void Activate(IApplicationServices services)
        {
            // A window that is still open is reused, so no services are read again and no tabs are
            // built.
            if (m_window != null)
            {
                m_window.Activate();
                return;
            }
            var graphicService = services.GetService(typeof(IGraphicService)) as IGraphicService;
            var graphicDataBase = services.GetService(typeof(IHitGraphicDataBase)) as IHitGraphicDataBase;
            var dataBase = services.GetService(typeof(IHitDataBase)) as IHitDataBase;
            m_designCode = new DesignCodeServiceWrapper((IDesignCodeService)services.GetService(typeof(IDesignCodeService)));

            var tabs = new TabControl();
            AddTab(tabs, new Hit2ElementViewModel(), new Hit2ElementViewControl(), graphicService, graphicDataBase, dataBase);
            // The height-offset tab reuses the HIT view control, paired with its own view model.
            AddTab(tabs, new HeightOffsetElementViewModel(), new Hit2ElementViewControl(), graphicService, graphicDataBase, dataBase);
            AddTab(tabs, new HitHtElementViewModel(), new HitHtElementViewControl(), graphicService, graphicDataBase, dataBase);
            AddTab(tabs, new HitScElementViewModel(), new HitScElementViewControl(), graphicService, graphicDataBase, dataBase);

            m_window = new Window { Title = "DXF", Content = tabs, Width = 1000, Height = 700 };
            m_window.Closed += (o, e) => { m_window = null; m_designCode.StrongAttached = false; };
            m_window.Show();
        }

        public void DeActivate()
        {
            // Close raises Closed, whose handler resets the window field; with no window open this
            // does nothing.
            if (m_window != null) m_window.Close();
        }

        private void AddTab(TabControl tabs, Hit2ElementViewModel viewModel, FrameworkElement view, IGraphicService graphicService,
                            IHitGraphicDataBase graphicDataBase, IHitDataBase dataBase)
        {
            viewModel.Graphic.GraphicService = graphicService;
            viewModel.Graphic.GraphicDataBase = graphicDataBase;
            viewModel.Dxf.GraphicService = graphicService;
            viewModel.Dxf.GraphicDataBase = graphicDataBase;
            viewModel.DesignCode = m_designCode.DesignCode;
            viewModel.DataBase = dataBase.GetDataBaseFileName();
            // Every design-code change reads the database file name again, so each tab gets both
            // values together.
            m_designCode.PropertyChanged += (o, e) =>
            {
                viewModel.DesignCode = m_designCode.DesignCode;
                viewModel.DataBase = dataBase.GetDataBaseFileName();
            };
            view.DataContext = viewModel;
            tabs.Items.Add(new TabItem { Header = viewModel.Header, Content = view });
        }
    }
}
