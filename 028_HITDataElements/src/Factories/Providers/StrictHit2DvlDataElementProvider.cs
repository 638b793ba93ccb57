/*
 * Recognises DVL names and maps them the same way as DDL: TB and SB counts, cover, a fixed tension
 * bar diameter of 14, and a shear bar diameter from the optional SbD. Height and length are both
 * multiplied by 10.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    internal class StrictHit2DvlDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2DvlDataElementProvider() : base() {}
        protected override Regex createRegex()
        {
            // Apart from the type text this matches the DD and DDL patterns. A name such as
            // "HIT-HP DVL-0202-20-50-30" has no SbD and so gets a shear bar diameter of 0.
            return new Regex(@"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>DVL)-(?<TB>\d\d)(?<SB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<SbD>\d\d))?(-ES)?(-SK)?\z");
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
                Shearbars = int.Parse(match.Groups["SB"].Value),
                TensionbarDiameter = 14,
                ShearbarDiameter = GetOptionalShearbarDiameter(match),
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10,
            };
        }
    }
}
