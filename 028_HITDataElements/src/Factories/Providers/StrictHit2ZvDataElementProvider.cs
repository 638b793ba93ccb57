/*
 * Recognises ZV names and copies SB and CSB counts, cover and the optional SbD into a
 * Hit2DataElement. Without SbD the shear bar diameter is 0. Height and length are the captured
 * values times 10.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;

namespace HIT.Data.Elements.Factories.Providers
{
    internal class StrictHit2ZvDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2ZvDataElementProvider() : base() { }

        protected override Regex createRegex()
        {
            // The "-" after ZV keeps ZVX names out. For example, "HIT-SP ZV-0602-18-80-35" gives 6
            // shear bars, 2 brackets and length 800.
            var pattern = @"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>ZV)-(?<SB>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<SbD>\d\d))?(-ES)?(-SK)?\z";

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
                Shearbars = int.Parse(match.Groups["SB"].Value),
                CompoundShearBrackets = int.Parse(match.Groups["CSB"].Value),
                ShearbarDiameter = GetOptionalShearbarDiameter(match),
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10
            };
        }
    }
}
