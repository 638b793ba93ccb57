/*
 * Named service contract returning graphic elements for a type string or an element, marked
 * expandable for property editing.
 */
using System.ComponentModel;
using SellaVia.Common;
using HIT.Contract;

namespace HIT.Data.Graphic
{
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public interface IHitGraphicDataBase : SellaVia.Services.INamedService
    {
        IGraphicElement GetGraphicElement(string type);
        IGraphicElement GetGraphicElement(IHitElement element);
    }
}
