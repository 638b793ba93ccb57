/*
 * Exposes a detail graphic for WPF binding. The constructor creates a DetailGraphic and hosts its
 * picture in one WindowsFormsHost kept for this object's lifetime. Setting HitElement looks up
 * that element's graphic in GraphicDataBase and hands it to the graphic, so GraphicDataBase must
 * be set before HitElement for the drawing to update.
 */
using System.ComponentModel;
using System.Windows.Forms.Integration;
using HIT.Contract;
using HIT.Data.Graphic;
using HIT.PlugIn;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic
{
    public class GraphicViewModel : FentaVan.WPF.Controls.AbstractViewModel
    {
        private readonly DetailGraphic m_graphic;

        private readonly WindowsFormsHost m_host;

        private IHitElementWrapper m_hitElement;

        public static readonly PropertyChangedEventArgs m_hitElementArgs  = LambdaHelper.CreatePropertyChangedArgs((GraphicViewModel o) => o.HitElement);

        public GraphicViewModel()
        {
            m_graphic = new DetailGraphic();
            m_host = GraphicHostFactory.CreateNewHost(m_graphic.Picture);
        }

        public IHitElementWrapper HitElement
        {
            get { return m_hitElement; }
            set
            {
                if (!Equals(m_hitElement, value))
                {
                    m_hitElement = value;
                    // With a null element or no database, the previously shown graphic element
                    // stays in place and only the property change is raised.
                    if ((m_hitElement != null) && (GraphicDataBase != null))
                    {
                        // An element that has a contract is looked up by that contract; otherwise
                        // its name is used.
                        if (m_hitElement.Contract == null)
                            m_graphic.GraphicElement = GraphicDataBase.GetGraphicElement(m_hitElement.Name);
                        else
                            m_graphic.GraphicElement = GraphicDataBase.GetGraphicElement(m_hitElement.Contract);
                    }
                    firePropertyChangedEvent(m_hitElementArgs);
                }
            }
        }

        public IHitGraphicDataBase GraphicDataBase { get; set; }

        public IGraphicService GraphicService
        {
            get { return m_graphic.GraphicService; }
            set { m_graphic.GraphicService = value; }
        }

        public WindowsFormsHost Host
        {
            get { return m_host; }
        }
    }
}
