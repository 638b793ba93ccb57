/*
 * Holds the values parsed from an element type string and does the parsing. FromElementName
 * matches the string against GetTypeRegex, fills the properties from the named groups and returns
 * null on no match. Type keeps the full string.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;

namespace HIT.Data.Graphic.Sc
{
    internal sealed class ScTypeInfo
    {
        public ScTypeInfo(string type)
        {
            Type = type;
        }

        public string Type { get; }

        public EInsulatingWidth InsulatingWidth { get; set; }

        public string MainType { get; set; }

        public int Tensionbars { get; set; }

        public double TensionbarDiameter { get; set; }

        public double MountingThread { get; set; }

        public int Shearbars { get; set; }

        public double ShearbarDiameter { get; set; }

        public double Height { get; set; }

        /// <summary>
        /// Returns a new Regex on each call. The optional group supplies the tension bar count and
        /// the mounting thread.
        /// </summary>
        public static Regex GetTypeRegex()
        {
            return new Regex(@"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>SDV|SMV|SZV)(?:-(?<TB>\d)M(?<MT>\d\d))?-(?<SB>\d\d)(?<SBD>\d\d)-(?<Height>\d\d)");
        }

        /// <summary>
        /// Height is the two digits times ten, so 20 gives 200. Enum.Parse ignores case and throws
        /// if EInsulatingWidth has no member with the captured name.
        /// </summary>
        public static ScTypeInfo FromElementName(string type)
        {
            var match = GetTypeRegex().Match(type);
            if (match.Success)
            {
                var result = new ScTypeInfo(type)
                {
                    InsulatingWidth = (EInsulatingWidth)Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                    MainType = match.Groups["MainType"].Value,
                    Shearbars = int.Parse(match.Groups["SB"].Value),
                    ShearbarDiameter = int.Parse(match.Groups["SBD"].Value),
                    Height = int.Parse(match.Groups["Height"].Value)*10
                };
                // For non-SZV types the tension bar diameter is the thread minus 2, so M16 gives
                // 14. These types need the optional group, because int.Parse throws on its empty
                // value.
                if (!string.Equals(result.MainType, "SZV"))
                {
                    result.Tensionbars = int.Parse(match.Groups["TB"].Value);
                    result.MountingThread = int.Parse(match.Groups["MT"].Value);
                    result.TensionbarDiameter = result.MountingThread - 2;
                }
                else
                {
                    // SZV strings carry no thread, so 16 is set, which makes the position rules
                    // take their thread-16 values. Tensionbars and TensionbarDiameter stay 0.
                    result.MountingThread = 16;
                }
                return result;

            }
            return null;
        }

    }

}
