/*
 * Recognizes US-style DVL element names and turns a matching name into a Hit2DataElement.
 * createRegex fixes the layout of the name, and createDataElement reads its named groups into the
 * element fields, scaling height and length by ten and fixing the tension bar diameter at 14.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    /// <summary>
    /// Provides Elements like HIT-SP DVL-2005-20-90-30 and HIT-SP DVL-2005-20-90-30-#4
    /// Remark: the suffixes -ES and -SK are accepted at the end of the name.
    /// </summary>
    internal class UsHit2DvlDataElementProvider : AbstractUsDataElementProvider
    {
        public UsHit2DvlDataElementProvider() :base()
        {
        }

        protected override Regex createRegex()
        {
            // The pattern is anchored with ^ and \z, so the whole name must match. TB and SB are
            // two adjacent two-digit fields, the #-diameter part is optional, and -ES then -SK may
            // follow in that order but are not captured.
            return new Regex(@"^(?<Prefix>HIT)-" +
                              "(?<JointWidth>HP|SP) " +
                              "(?<MainType>DVL)-" +
                              "(?<TB>\\d\\d)" +
                              "(?<SB>\\d\\d)-" +
                              "(?<Height>\\d\\d)-" +
                              "(?<Length>\\d{2,3})-" +
                              "(?<ConcreteCover>\\d\\d)" +
                              "(-(?<SbD>(#)\\d))?" +
                              "(-ES)?" +
                              "(-SK)?\\z");
        }

        protected override IHitDataElement createDataElement(System.Text.RegularExpressions.Match match)
        {
            // For HIT-SP DVL-2005-20-90-30 this gives TB 20, SB 5, Height 200, Length 900 and
            // cover 30. SbD is an empty string when the name has no # part.
            return new Hit2DataElement
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                ConcreteCover = Double.Parse(match.Groups["ConcreteCover"].Value),
                Tensionbars = int.Parse(match.Groups["TB"].Value),
                Shearbars = int.Parse(match.Groups["SB"].Value),
                TensionbarDiameter = 14,
                ShearbarDiameter = this.GetShearbarDiameter(match.Groups["SbD"].Value),
                Length = Double.Parse(match.Groups["Length"].Value) * 10.0,
                Height = Double.Parse(match.Groups["Height"].Value) * 10.0,
            };
        }
    }
}
