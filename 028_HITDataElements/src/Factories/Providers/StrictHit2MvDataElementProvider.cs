/*
 * Recognises MV names: TB and CSB counts, height, length, cover, an optional two-digit TbD and an
 * optional height offset suffix. The built element's tension bar diameter comes from TbD when
 * present, otherwise 0. Length and height are scaled by 10.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;

namespace HIT.Data.Elements.Factories.Providers
{
    /// <summary>
    /// Strict Hit2 Mv Data Element Provider
    /// </summary>
    /// <seealso cref="HIT.Data.Elements.Factories.Providers.AbstractStrictDataElementProvider" />
    internal class StrictHit2MvDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2MvDataElementProvider() : base() { }
        protected override Regex createRegex()
        {
            // The "-" after MV keeps MVX and MVXL names out. For example, "HIT-HP
            // MV-0603-16-100-30-10-OD 20" matches with TbD 10.
            var pattern = @"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>MV)-(?<TB>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<TbD>\d\d))?(?<HightOffset>-(OD|OU) ?\d*)?(-ES)?(-SK)?\z";

            return new Regex(pattern);
        }

        protected override IHitDataElement createDataElement(Match match)
        {
            // Only receives TryParse's output; the value is read again by Parse.
            double helper;
            return new Hit2DataElement()
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                ConcreteCover = double.Parse(match.Groups["ConcreteCover"].Value),
                Tensionbars = int.Parse(match.Groups["TB"].Value),
                CompoundShearBrackets = int.Parse(match.Groups["CSB"].Value),
                TensionbarDiameter = double.TryParse(match.Groups["TbD"].Value, out helper) ? double.Parse(match.Groups["TbD"].Value) : 0,
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10,
            };
        }
    }
}
