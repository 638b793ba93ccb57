/*
 * Turns any IHit2DataElement into a storable Hit2DataElement with a name not yet used in the data
 * source given to the constructor. An instance that already is a Hit2DataElement is reused, and
 * any other implementation is copied field by field. In both cases a new name comes from scanning
 * the current names in m_dataSource.
 */
using HIT.Contract;
using System;
using System.Collections.Generic;
using System.Linq;

namespace HIT.Data.Custom.Elements
{
    internal class Hit2DataElementConverter
    {
        private readonly IEnumerable<Hit2DataElement> m_dataSource;

        public Hit2DataElementConverter(IEnumerable<Hit2DataElement> dataSource)
        {
            if (dataSource is null)
            {
                throw new ArgumentNullException(nameof(dataSource));
            }

            m_dataSource = dataSource;
        }

        public Hit2DataElement CreateHit2DataElement(IHit2DataElement item)
        {
            if (item is null)
            {
                return null;
            }

            // The same object is returned, and a missing name is written into the caller's
            // instance, not into a copy.
            if (typeof(Hit2DataElement).IsAssignableFrom(item.GetType()))
            {
                var element = (Hit2DataElement)item;
                if (string.IsNullOrEmpty(element.Name))
                {
                    element.Name =  getNewElementname();
                }
                return element;
            }
            else
            {
                return CreateNewHit2DataElement(item);
            }
        }

        /// <summary>
        /// Prefix is not copied, so the new element always reports an empty prefix.
        /// </summary>
        protected Hit2DataElement CreateNewHit2DataElement(IHit2DataElement item)
        {
            return new Hit2DataElement()
            {
                Name = getNewElementname(),
                CompoundShearBrackets = item.CompoundShearBrackets,
                Concrete = item.Concrete,
                ConcreteCover = item.ConcreteCover,
                Height = item.Height,
                InsulatingWidth = item.InsulatingWidth,
                Length = item.Length,
                M1  = item.M1,
                M2 = item.M2,
                MainType = item.MainType,
                ShearbarDiameter = item.ShearbarDiameter,
                Shearbars = item.Shearbars,
                TensionbarDiameter = item.TensionbarDiameter,
                Tensionbars = item.Tensionbars,
                V1 = item.V1,
                V2 = item.V2
            };
        }

        private string getNewElementname()
        {
            var result = string.Empty;
            var names = m_dataSource.Select(data => data.Name);
            // With n stored names, the n+1 candidates Element0 to Elementn cannot all be taken, so
            // a free one is found; for example, stored names Element0 and Element2 give Element1.
            // names is a lazy query, so Count() and every Contains() enumerate m_dataSource again.
            // A name is not reserved, so two calls made before either element is stored return the
            // same name.
            for (int i = 0; i <= names.Count(); i++)
            {
                var nameSuggestion = $"Element{i}";
                if (!names.Contains(nameSuggestion))
                {
                    result = nameSuggestion;
                    break;
                }
            }
            return result;
        }
    }
}
