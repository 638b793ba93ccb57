/*
 * Recognises FK names, which carry only joint width, height and length. Only prefix, main type,
 * insulating width, length and height are set; counts and diameters are not assigned here.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    internal class StrictHit2FkDataElementProvider : AbstractStrictDataElementProvider
    {
        public StrictHit2FkDataElementProvider() : base() { }

        protected override Regex createRegex()
        {
            // Length is either two or three digits or the literal "COR".
            return new Regex(@"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>FK)-(?<Height>\d\d)-(?<Length>\d{2,3}|COR)\z");
        }

        protected override IHitDataElement createDataElement(Match match)
        {
            double length = 0;

            // For "COR" TryParse fails and length stays 0. A numeric length such as 125 becomes
            // 1250.
            if (double.TryParse(match.Groups["Length"].Value, out length))
            {
                // convert to mm
                length = length * 10.0;
            }

            return new Hit2DataElement()
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                Length = length,
                Height = double.Parse(match.Groups["Height"].Value) * 10
            };
        }
    }
}
