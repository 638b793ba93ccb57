/*
 * Recognises ZDX names. They have the same shape as ZD names: SB then CSB counts, cover and an
 * optional SbD. After scaling, a length of exactly 330 is replaced by 333.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;

namespace HIT.Data.Elements.Factories.Providers
{
    internal class StrictHit2ZdxDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2ZdxDataElementProvider() : base() { }

        protected override Regex createRegex()
        {
            // Differs from ZD only in the type text.
            var pattern = @"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>ZDX)-(?<SB>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<SbD>\d\d))?(-ES)?(-SK)?\z";

            return new Regex(pattern);
        }

        protected override IHitDataElement createDataElement(Match match)
        {
            var element = new Hit2DataElement()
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
            // The check runs after the ×10 scaling, so it fires for a length group of "33" or
            // "033". Both parse to 33 and become 330, which is then stored as 333.
            if (element.Length == 330)
            {
                element.Length = 333; // convert to 333
            }
            return element;

        }
    }
}
