/*
 * Builds a detail view of one graphic element: a viewport measured in millimetres and a picture
 * drawn into it, rebuilt whenever a different element is assigned. Assigning GraphicElement clears
 * the picture, fetches the element's part picture from the graphic service, optionally labels it
 * with the element's type name, and then resets the picture and zooms to fit.
 */
using System;
using FentaVan.Extensions;
using SellaVia.Measurement;


using SellaVia.ViewGraphic;
using HIT.Contract;
using HIT.Data.Elements;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic
{
    class DetailGraphic
    {
        private vp_Viewport m_viewPort;
        private vp_Picture m_picture;

        private IGraphicService m_graphicService;

        private IGraphicElement m_graphicElement;

        public DetailGraphic()
        {
            m_viewPort = new vp_Viewport();
            m_viewPort.PrinterMeasure = vp_Viewport.eLongMeasure.mm;
            m_viewPort.SecondaryLMeasure = vp_Viewport.eLongMeasure.mm;
            m_picture = new vp_Picture(m_viewPort);

            // The label flag is read only during a rebuild, so changing it later has no effect
            // until another element is assigned.
            AutoAddElementType = true;
        }

        public bool AutoAddElementType { get; set; }

        public vp_Viewport Viewport
        {
            get
            {
                return m_viewPort;
            }
        }

        public vp_Picture Picture
        {
            get
            {
                return m_picture;
            }
        }

        public IGraphicElement GraphicElement
        {
            get
            {
                return m_graphicElement;
            }
            set
            {
                // This is a reference comparison, so reassigning the same element skips the
                // rebuild.
                if (m_graphicElement != value)
                {
                    m_graphicElement = value;
                    setGraphicElementForPicture(value);
                }
            }
        }

        public IGraphicService GraphicService
        {
            get
            {
                return m_graphicService;
            }
            set
            {
                m_graphicService = value;
            }
        }

        private bool hasValidBaseInfo(IGraphicElement graphic)
        {
            return graphic != null && graphic.BaseInfo != null;
        }

        private string getTypeName(IGraphicElement graphic)
        {
            if (hasValidBaseInfo(graphic))
            {
                return graphic.BaseInfo.Type;
            }
            return String.Empty;
        }

        private void setGraphicElementForPicture(IGraphicElement element)
        {
            // A null element, like one without BaseInfo, leaves an empty, refitted view.

            this.Picture.Clear();
            if (hasValidBaseInfo(element))
            {
                // GraphicService must be set before an element with base info is assigned, because
                // a null service makes this call throw NullReferenceException.
                vp_PartPicture elementPicture = GraphicService.GetElementDetailGrapic(element, m_viewPort);

                //此编译结构的目的是计算当前elementPicture的可见范围，g_Picture['elementPicture'].Bounds的获取
                elementPicture.Reset();

                Picture.Add(elementPicture);
                if (AutoAddElementType)
                {
                    vp_Text text = new vp_Text();

                    Picture.Add(text);
                    // The label sits at the part's left edge, at Y plus height: for bounds X=10,
                    // Y=20, Height=5 it goes at (10, 25).
                    text.SetValue(elementPicture.Bounds.X,
                                  elementPicture.Bounds.Y + elementPicture.Bounds.Height,
                                  getTypeName(element));
                }
            }
            // This runs for null elements too, so the viewport refits even when the picture is
            // empty.
            Picture.Reset();
            m_viewPort.ZoomAll();
        }
    }
}
