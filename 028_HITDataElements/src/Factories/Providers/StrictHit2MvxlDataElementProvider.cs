/*
 * Recognises MVXL names. These always end in a four-digit block after the cover: two digits of
 * shear bar count, then two digits of shear bar diameter. TB and CSB counts come from the digits
 * after the type. Unlike MVX, this pattern allows no height offset suffix.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;

namespace HIT.Data.Elements.Factories.Providers
{
    internal class StrictHit2MvxlDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2MvxlDataElementProvider() : base() { }

        protected override Regex createRegex()
        {
            // Both SB and SbD are required here. In "HIT-HP MVXL-0604-20-100-30-0610", SB is 06,
            // so there are 6 shear bars, and SbD is 10.
            var pattern = @"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>MVXL)-(?<TB>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)-(?<SB>\d\d)(?<SbD>\d\d)(-ES)?(-SK)?\z";

            return new Regex(pattern);
        }

        protected override IHitDataElement createDataElement(Match match)
        {
            double helper; //hilfsvariable fü die standardisierung bei tryparse

            return new Hit2DataElement()
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                ConcreteCover = double.Parse(match.Groups["ConcreteCover"].Value),
                Shearbars = int.Parse(match.Groups["SB"].Value),
                Tensionbars = int.Parse(match.Groups["TB"].Value),
                CompoundShearBrackets = int.Parse(match.Groups["CSB"].Value),
                TensionbarDiameter = double.TryParse(match.Groups["TbD"].Value, out helper) ? double.Parse(match.Groups["TbD"].Value) : 12,
                ShearbarDiameter = double.Parse(match.Groups["SbD"].Value),
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10
            };
        }
    }
}
