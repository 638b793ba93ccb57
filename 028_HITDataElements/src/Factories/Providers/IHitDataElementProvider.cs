using HIT.Contract;
using System;

namespace HIT.Data.Elements.Factories.Providers
{
    /// <summary>
    /// Every individual IHitDataElementproviders asks the IHitDataElementFactory if it's responsible for a certain name.
    /// </summary>
    public interface IHitDataElementProvider
    {
        /// <summary>
        /// Returns whether this provider handles the given designation.
        /// </summary>
        bool CanProvide(String name);
        /// <summary>
        /// Builds the element for a designation that CanProvide accepts.
        /// </summary>
        IHitDataElement Provide(String name);
    }
}
