/*
 * Holds a type string and an optional element, set only by its three constructors from an element,
 * a type, or both.
 */
using HIT.Contract;
using System;

namespace HIT.Data.Graphic
{
    public sealed class BaseInfo : IBaseInfo
    {
        public BaseInfo(IHitElement element)
        {
            Element = element;
            // A null element leaves both properties null.
            if (element != null)
                Type = element.Type;
        }

        public BaseInfo(IHitElement element, string type)
        {
            Element = element;
            Type = type;
        }

        public BaseInfo(string type)
        {
            Type = type;
        }

        public string Type { get; private set; }
        public IHitElement Element { get; private set; }
    }
}
