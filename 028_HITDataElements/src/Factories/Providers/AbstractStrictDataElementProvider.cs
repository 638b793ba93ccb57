/*
 * Base for providers that each recognise one element name format with a regular expression and
 * build a data element from its named groups. Subclasses supply the pattern and the mapping from
 * groups to element. The pattern is built on first use and then shared by CanProvide and Provide.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    internal abstract class AbstractStrictDataElementProvider : IHitDataElementProvider
    {
        private readonly Lazy<System.Text.RegularExpressions.Regex> m_regex;

        public AbstractStrictDataElementProvider()
        {
            m_regex = new Lazy<Regex>(createRegex);
        }

        protected abstract Regex createRegex();

        protected abstract IHitDataElement createDataElement(Match match);

        /// <summary>
        /// The pattern's optional shear bar diameter group "SbD"; a code without it gives 0.
        /// </summary>
        protected static double GetOptionalShearbarDiameter(Match match)
        {
            // The group's Value is parsed only when the group took part in the match.
            return match.Groups["SbD"].Success ? double.Parse(match.Groups["SbD"].Value) : 0;
        }

        public bool CanProvide(string name)
        {
            return m_regex.Value.IsMatch(name);
        }

        public IHitDataElement Provide(string name)
        {
            // Provide may only be called with names that CanProvide accepts. Any other name raises
            // ArgumentException.
            if (!CanProvide(name))
            {
                throw new ArgumentException();
            }
            return createDataElement(m_regex.Value.Match(name));
        }
    }
}
