using HIT.Contract;

namespace HIT.Data.Graphic.Sc
{
    /// <summary>
    /// The graphic of an SC element: its parts (the HIT.Contract.Sc components) in Items.
    /// </summary>
    public interface IScGraphicElement : IGraphicElement
    {
    }
}
