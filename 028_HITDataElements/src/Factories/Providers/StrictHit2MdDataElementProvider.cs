/*
 * Recognises MD names, where the four digits after the type are the TB and CSB counts. The element
 * takes those counts, cover, length and height from the name, with a fixed tension bar diameter of
 * 12. It sets no shear bar count or diameter.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;

namespace HIT.Data.Elements.Factories.Providers
{
    /// <summary>
    /// Strict Hit2 Md Data Element Provider
    /// </summary>
    /// <seealso cref="HIT.Data.Elements.Factories.Providers.AbstractStrictDataElementProvider" />
    internal class StrictHit2MdDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2MdDataElementProvider() { }

        protected override Regex createRegex()
        {
            // After the cover the pattern allows an optional two-digit TbD, then an optional
            // HightOffset of "-OD" or "-OU" with an optional space and digits, then -ES and -SK.
            // For example, "HIT-SP MD-0802-20-100-40-OU 30" matches with HightOffset "-OU 30".
            var pattern = @"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>MD)-(?<TB>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<TbD>\d\d))?(?<HightOffset>-(OD|OU) ?\d*)?(-ES)?(-SK)?\z";

            return new Regex(pattern);
        }

        protected override IHitDataElement createDataElement(Match match)
        {
            return new Hit2DataElement()
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                ConcreteCover = double.Parse(match.Groups["ConcreteCover"].Value),
                Tensionbars = int.Parse(match.Groups["TB"].Value),
                CompoundShearBrackets = int.Parse(match.Groups["CSB"].Value),
                TensionbarDiameter = 12,
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10,
            };
        }
    }
}
