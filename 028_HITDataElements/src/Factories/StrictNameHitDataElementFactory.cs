/*
 * Turns an element name into a data element by asking a fixed set of format providers which of
 * them accepts it. The provider list is created on the first call to GetElement and then reused.
 * The matching provider parses the name; a name no provider accepts gives null.
 */
using HIT.Contract;
using HIT.Data.Elements.Factories.Providers;
using System;
using System.Collections.Generic;
using System.Linq;

namespace HIT.Data.Elements.Factories
{
    public class StrictNameHitDataElementFactory : IHitDataElementFactory
    {
        private Lazy<IEnumerable<IHitDataElementProvider>> m_providers;

        public StrictNameHitDataElementFactory()
        {
            // Lazy in its default mode creates the list once, even when several threads call
            // GetElement for the first time together.
            m_providers = new Lazy<IEnumerable<IHitDataElementProvider>>(createProviders);
        }

        public IHitDataElement GetElement(string name)
        {
            // Every provider is tested, and Provide runs only for those whose pattern matches.
            // SingleOrDefault returns null when none match and throws InvalidOperationException
            // when more than one does. A new provider's pattern must therefore not accept names
            // that another provider already accepts.
            return m_providers.Value
                .Where(p => p.CanProvide(name))
                .Select(p => p.Provide(name))
                .SingleOrDefault();
        }

        private IEnumerable<IHitDataElementProvider> createProviders()
        {
            // Order does not change the result, since all matches are collected before
            // SingleOrDefault checks how many there are.
            return new List<IHitDataElementProvider>()
            {
                new StrictHit2MvDataElementProvider(),
                new StrictHit2MvxDataElementProvider(),
                new StrictHit2MvxlDataElementProvider(),
                new StrictHit2ZvDataElementProvider(),
                new StrictHit2ZvxDataElementProvider(),
                new StrictHit2DdDataElementProvider(),
                new StrictHit2DdlDataElementProvider(),
                new StrictHit2DvlDataElementProvider(),
                new StrictHit2FkDataElementProvider(),
                new StrictHit2ZdDataElementProvider(),
                new StrictHit2ZdxDataElementProvider(),
                new StrictHit2MdDataElementProvider(),
                new UsHit2DdDataElementProvider(),
                new UsHit2DdlDataElementProvider(),
                new UsHit2DvlDataElementProvider(),
                new UsHit2MvxlDataElementProvider(),
                new UsHit2ZdxDataElementProvider(),
                new UsHit2ZvxDataElementProvider()
            };
        }
    }
}
