/*
 * Contract for turning one graphic element into a picture on a viewport.
 */
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;

namespace HIT.Graphic.Sc
{
    public interface IPictureFactory
    {
        vp_PartPicture GetPicture(IScGraphicElement element, vp_Viewport viewport);
    }
}
