/*
 * Recognises DD names whose optional shear bar diameter is written as "#" and one digit. The
 * inherited lookup turns "#1" to "#4" into 6 to 12. Tension bar diameter is fixed at 12, and
 * counts, cover, height and length are read as in the other DD format.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    /// <summary>
    /// Us Hit2 DD Data Element Provider
    /// </summary>
    /// <seealso cref="HIT.Data.Elements.Factories.Providers.AbstractUsDataElementProvider" />
    internal class UsHit2DdDataElementProvider : AbstractUsDataElementProvider
    {
        public UsHit2DdDataElementProvider() : base() { }

        protected override Regex createRegex()
        {
            // The SbD group captures the "#" too, so its Value is a text such as "#3", exactly
            // what the lookup expects.
            return new Regex(@"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>DD)-(?<TB>\d\d)(?<SB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<SbD>(#)\d))?(-ES)?(-SK)?\z");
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
                ShearbarDiameter = GetShearbarDiameter(match.Groups["SbD"].Value),
                Length = double.Parse(match.Groups["Length"].Value) * 10,
                Height = double.Parse(match.Groups["Height"].Value) * 10,
            };
        }
    }
}
