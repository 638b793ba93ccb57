/*
 * Recognises DD names and copies their fields into a Hit2DataElement. Tension bar diameter is
 * fixed at 12. The shear bar diameter comes from the optional two-digit SbD and is 0 without it.
 * Trailing -ES and -SK are accepted but not stored.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    internal class StrictHit2DdDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2DdDataElementProvider() : base() { }

        protected override Regex createRegex()
        {
            // The "-" required after DD keeps DDL names out. \z rejects even a trailing newline.
            // For example, "HIT-HP DD-0406-16-100-30" gives TB 04, SB 06, height 16, length 100
            // and cover 30.
            return new Regex(@"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>DD)-(?<TB>\d\d)(?<SB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<SbD>\d\d))?(-ES)?(-SK)?\z");
        }

        protected override IHitDataElement createDataElement(System.Text.RegularExpressions.Match match)
        {
            return new Hit2DataElement()
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                ConcreteCover = double.Parse(match.Groups["ConcreteCover"].Value),
                Tensionbars = int.Parse(match.Groups["TB"].Value),
                Shearbars = int.Parse(match.Groups["SB"].Value),
                TensionbarDiameter = 12,
                ShearbarDiameter = GetOptionalShearbarDiameter(match),
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10,
            };
        }
    }
}
