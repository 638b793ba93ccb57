/*
 * Adds a lookup for subclasses whose names write the diameter as "#" and one digit: "#1" to "#4"
 * map to 6, 8, 10 and 12.
 */
using HIT.Contract;

namespace HIT.Data.Elements.Factories.Providers
{
    internal abstract class AbstractUsDataElementProvider : AbstractStrictDataElementProvider
    {
        public AbstractUsDataElementProvider() : base() { }

        protected double GetShearbarDiameter(string matchValue)
        {
            switch (matchValue)
            {
                case "#1":
                    return 6;

                case "#2":
                    return 8;

                case "#3":
                    return 10;

                case "#4":
                    return 12;

                // Other codes, and the empty Value of an absent group, give 0.
                default:
                    return 0;
            }
        }

    }
}
