/*
 * Recognizes US-style ZVX names and converts a match into a Hit2DataElement with shear bar and
 * compound shear bracket counts, but sets no tension bar fields. Height and length are scaled by
 * ten, and a scaled length of exactly 330 is replaced by 333.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    /// <summary>
    /// Provides Elements like HIT-SP ZVX-1101-33-110-30 and HIT-SP ZVX-1101-33-110-30-#4
    /// Remark: the suffixes -ES and -SK are accepted at the end of the name.
    /// </summary>
    internal class UsHit2ZvxDataElementProvider : AbstractUsDataElementProvider
    {
        public UsHit2ZvxDataElementProvider() :base()
        {
        }

        protected override Regex createRegex()
        {
            // The first four digits split into SB and then CSB. The #-diameter part is optional,
            // and -ES and -SK are matched but not captured.
            return new Regex(@"^(?<Prefix>HIT)-" +
                              "(?<JointWidth>HP|SP) " +
                              "(?<MainType>ZVX)-" +
                              "(?<SB>\\d\\d)" +
                              "(?<CSB>\\d\\d)-" +
                              "(?<Height>\\d\\d)-" +
                              "(?<Length>\\d{2,3})-" +
                              "(?<ConcreteCover>\\d\\d)" +
                              "(-(?<SbD>(#)\\d))?" +
                              "(-ES)?" +
                              "(-SK)?\\z");
        }

        protected override IHitDataElement createDataElement(System.Text.RegularExpressions.Match match)
        {
            // For HIT-SP ZVX-1101-33-110-30 this gives SB 11, CSB 1, Height 330, Length 1100 and
            // cover 30.
            var result = new Hit2DataElement
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                ConcreteCover = Double.Parse(match.Groups["ConcreteCover"].Value),
                Shearbars = int.Parse(match.Groups["SB"].Value),
                CompoundShearBrackets = int.Parse(match.Groups["CSB"].Value),
                ShearbarDiameter = this.GetShearbarDiameter(match.Groups["SbD"].Value),
                Length = Double.Parse(match.Groups["Length"].Value) * 10.0,
                Height = Double.Parse(match.Groups["Height"].Value) * 10.0,
            };
            
            // Only a Length group of 33 yields 330. For HIT-SP ZVX-1101-33-33-30 the length
            // becomes 333, while 330 in the name scales to 3300 and is left alone.
            if (result.Length == 330)
            {
                result.Length = 333;
            }
            return result;
        }
    }
}
