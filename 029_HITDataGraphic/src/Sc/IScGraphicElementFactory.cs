using System;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    /// <summary>
    /// Builds the graphic of an SC element from its type name or from the element; 015 loads the
    /// implementation (021) by name.
    /// </summary>
    public interface IScGraphicElementFactory
    {
        bool IsCorrectTypeString(string type);
        IScGraphicElement Create(string type, IServiceProvider serviceProvider);
        IScGraphicElement Create(IScElement element, IServiceProvider serviceProvider);
    }
}
