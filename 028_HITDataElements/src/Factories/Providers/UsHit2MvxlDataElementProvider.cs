/*
 * Recognizes US-style MVXL names. Unlike the other variants, these carry a required shear bar
 * count and #-diameter after the concrete cover. createRegex defines the layout, and
 * createDataElement maps the named groups into a Hit2DataElement, scaling height and length by
 * ten.
 */
using HIT.Contract;
using System;
using System.Text.RegularExpressions;

namespace HIT.Data.Elements.Factories.Providers
{
    /// <summary>
    /// Looks like: "HIT-SP MVXL-2019-23-110-30-14#3".
    /// - "HIT" = prefix
    /// - "SP" or "HP" = insulating width
    /// - "MVXL" = main type
    /// - "20" (tensionbars) = 20
    /// - "19" (compound shear brackets) = 19
    /// - "23" x10 (height) = 230
    /// - "110" x10 (length) = 1100
    /// - "30" (concrete cover) = 30
    /// - "14" (shearbars) = 14
    /// - "#3" (SB diameter)
    /// </summary>
    internal class UsHit2MvxlDataElementProvider : AbstractUsDataElementProvider
    {
        public UsHit2MvxlDataElementProvider() : base()
        {
        }

        protected override Regex createRegex()
        {
            // SB and SbD follow the cover with no dash between them, and neither is optional, so a
            // name without the # part does not match. -ES and -SK are still optional and are not
            // captured.
            return new Regex(@"^(?<Prefix>HIT)-" +
                              "(?<JointWidth>HP|SP) " +
                              "(?<MainType>MVXL)-" +
                              "(?<TB>\\d\\d)" +
                              "(?<CSB>\\d\\d)-" +
                              "(?<Height>\\d\\d)-" +
                              "(?<Length>\\d{2,3})-" +
                              "(?<ConcreteCover>\\d\\d)-" +
                              "(?<SB>\\d\\d)" +
                              "(?<SbD>(#)\\d)" +
                              "(-ES)?" +
                              "(-SK)?\\z");
        }

        protected override IHitDataElement createDataElement(Match match)
        {
            // The pattern defines no TbD group, so its Value is empty, TryParse fails and
            // TensionbarDiameter becomes 12.
            double tbd;
            // For HIT-SP MVXL-2019-23-110-30-14#3 this gives TB 20, CSB 19, Height 230, Length
            // 1100, cover 30, Shearbars 14 and SbD "#3".
            return new Hit2DataElement
            {
                Prefix = match.Groups["Prefix"].Value,
                MainType = match.Groups["MainType"].Value,
                InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                ConcreteCover = Double.Parse(match.Groups["ConcreteCover"].Value),
                Shearbars = int.Parse(match.Groups["SB"].Value),
                Tensionbars = int.Parse(match.Groups["TB"].Value),
                CompoundShearBrackets = int.Parse(match.Groups["CSB"].Value),
                TensionbarDiameter = Double.TryParse(match.Groups["TbD"].Value, out tbd) ? Double.Parse(match.Groups["TbD"].Value) : 12,
                ShearbarDiameter = GetShearbarDiameter(match.Groups["SbD"].Value),
                Length = Double.Parse(match.Groups["Length"].Value) * 10.0,
                Height = Double.Parse(match.Groups["Height"].Value) * 10.0,
            };
        }
    }
}
