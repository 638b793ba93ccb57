/*
 * Recognises MVX names. They have the same shape as MV names: TB and CSB counts, cover, an
 * optional TbD and an optional -OD/-OU offset suffix. The difference is that a name without TbD
 * gets a tension bar diameter of 12 instead of 0.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;

namespace HIT.Data.Elements.Factories.Providers
{
    internal class StrictHit2MvxDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2MvxDataElementProvider() : base() { }

        protected override Regex createRegex()
        {
            // The "-" directly after MVX means MVXL names never match here. An offset suffix such
            // as "-OU 20" only affects matching and is not copied to the element.
            var pattern = @"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>MVX)-(?<TB>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<TbD>\d\d))?(?<HightOffset>-(OD|OU) ?\d*)?(-ES)?(-SK)?\z";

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
                Tensionbars = int.Parse(match.Groups["TB"].Value),
                CompoundShearBrackets = int.Parse(match.Groups["CSB"].Value),
                TensionbarDiameter = double.TryParse(match.Groups["TbD"].Value, out helper) ? double.Parse(match.Groups["TbD"].Value) : 12,
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10,
            };
        }
    }
}
