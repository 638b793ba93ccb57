/*
 * Factory contracts that create graphic elements, with a service provider, from either a typed
 * element or a type string.
 */
using System;
using HIT.Contract;

namespace HIT.Data.Graphic
{
    /// <summary>
    /// Contravariant, so a factory for a base element type also accepts derived ones.
    /// </summary>
    public interface IFromHitElementGraphicElementFactory<in HitElementType> where HitElementType : IHitElement
    {
        IGraphicElement Create(HitElementType element, IServiceProvider serviceProvider);
    }

    public interface IFromStringGraphicElementFactory
    {
        bool IsCorrectTypeString(string type);
        IGraphicElement Create(string type, IServiceProvider serviceProvider);
    }
}
