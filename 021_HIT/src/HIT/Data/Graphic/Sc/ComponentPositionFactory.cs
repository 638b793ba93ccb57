/*
 * Computes nine insertion points for the parts of an element from its type string and keeps them
 * for later reads. Create either parses the string into an ScTypeInfo or takes one already parsed,
 * then runs one builder per point and stores each result in its field. The InsertPoint properties
 * only return those fields, so they stay null until Create has run. Each builder returns a new
 * ComponentPosition built from constants chosen by main type, mounting thread, insulating width,
 * shear bar diameter and height. Points 5, 6 and 7 reuse coordinates of points 4, 2 and 3.
 */
using System;
using System.Text.RegularExpressions;
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Data.Graphic.Sc.Contracts;

namespace HIT.Data.Graphic.Sc
{
    public class ComponentPositionFactory : IScComponentPositionFactory
    {
        /// <summary>
        /// Set only by Create. Each call replaces all nine with new objects, and every later read
        /// of an InsertPoint returns that same instance.
        /// </summary>
        private IScComponentPosition insertPosition1;
        private IScComponentPosition insertPosition2;
        private IScComponentPosition insertPosition3;
        private IScComponentPosition insertPosition4;
        private IScComponentPosition insertPosition5;
        private IScComponentPosition insertPosition6;
        private IScComponentPosition insertPosition7;
        private IScComponentPosition insertPosition8;
        private IScComponentPosition insertPosition9;

        /// <summary>
        /// The type must match the pattern in createRegex. Otherwise GetTypeInfo returns null and
        /// the builders throw a NullReferenceException when they read its members.
        /// </summary>
        public void Create(string type, IServiceProvider serviceProvider)
        {
            var typeInfo = GetTypeInfo(type);
            Create(typeInfo, serviceProvider);
        }

        /// <summary>
        /// The order of the nine calls does not matter, since each builder reads only typeInfo and
        /// none reads the fields.
        /// </summary>
        internal void Create(ScTypeInfo typeInfo, IServiceProvider serviceProvider)
        {
            insertPosition1 = GetInsertPosition1(typeInfo);
            insertPosition2 = GetInsertPosition2(typeInfo);
            insertPosition3 = GetInsertPosition3(typeInfo);
            insertPosition4 = GetInsertPosition4(typeInfo);
            insertPosition5 = GetInsertPosition5(typeInfo);
            insertPosition6 = GetInsertPosition6(typeInfo);
            insertPosition7 = GetInsertPosition7(typeInfo);
            insertPosition8 = GetInsertPosition8(typeInfo);
            insertPosition9 = GetInsertPosition9(typeInfo);
        }

        public IScComponentPosition InsertPoint1
        {
            get { return insertPosition1; }
        }

        public IScComponentPosition InsertPoint2
        {
            get { return insertPosition2; }
        }

        public IScComponentPosition InsertPoint3
        {
            get { return insertPosition3; }
        }

        public IScComponentPosition InsertPoint4
        {
            get { return insertPosition4; }
        }

        public IScComponentPosition InsertPoint5
        {
            get { return insertPosition5; }
        }

        public IScComponentPosition InsertPoint6
        {
            get { return insertPosition6; }
        }

        public IScComponentPosition InsertPoint7
        {
            get { return insertPosition7; }
        }

        public IScComponentPosition InsertPoint8
        {
            get { return insertPosition8; }
        }

        public IScComponentPosition InsertPoint9
        {
            get { return insertPosition9; }
        }

        /// <summary>
        /// Z is 18 for mounting thread 16 and 14 for any other value, including the 0 an SZV gets
        /// from GetTypeInfo.
        /// </summary>
        private IScComponentPosition GetInsertPosition1(ScTypeInfo typeInfo)
        {
            return new ComponentPosition
            {
                X = 25,
                Y = -15,
                Z = typeInfo.MountingThread == 16
                    ? 18
                    : 14
            };
        }

        private IScComponentPosition GetInsertPosition2(ScTypeInfo typeInfo)
        {
            // Only an SDV with thread 22 gets Z 36. The first branch and the else both yield 40,
            // so SMV with 22, SZV and every other combination land at 40.
            double Z = 0;
            if ((typeInfo.MainType == "SDV" || typeInfo.MainType == "SMV") && typeInfo.MountingThread == 16)
            {
                Z = 40;
            }
            else if (typeInfo.MainType == "SDV" && typeInfo.MountingThread == 22)
            {
                Z = 36;
            }
            else { Z = 40; }

            // Y is -74 for thread 16 and -89 otherwise. Point 3 uses the same rules at X 182.5,
            // which puts it 115 further along X than this point.
            return new ComponentPosition
            {
                X = 67.5,
                Y = typeInfo.MountingThread == 16
                    ? -74
                    : -89,
                Z = Z
            };
        }

        private IScComponentPosition GetInsertPosition3(ScTypeInfo typeInfo)
        {
            double Z = 0;
            if ((typeInfo.MainType == "SDV" || typeInfo.MainType == "SMV") && typeInfo.MountingThread == 16)
            {
                Z = 40;
            }
            else if (typeInfo.MainType == "SDV" && typeInfo.MountingThread == 22)
            {
                Z = 36;
            }
            else { Z = 40; }

            return new ComponentPosition
            {
                X = 182.5,
                Y = typeInfo.MountingThread == 16
                    ? -74
                    : -89,
                Z = Z
            };
        }

        /// <summary>
        /// X is half of what remains of 66 after the diameter. For example, diameter 12 gives 27;
        /// the division is in double, so 11 gives 27.5.
        /// </summary>
        private IScComponentPosition GetInsertPosition4(ScTypeInfo typeInfo)
        {
            return new ComponentPosition
            {
                X = (66 - typeInfo.ShearbarDiameter) / 2,
                Y = 24,
                Z = 30
            };
        }

        /// <summary>
        /// Derived from a fresh point 4: X adds 184 plus the diameter, while Y and Z are kept. For
        /// diameter 12 this gives 27 + 184 + 12 = 223.
        /// </summary>
        private IScComponentPosition GetInsertPosition5(ScTypeInfo typeInfo)
        {
            var insertPoint4 = GetInsertPosition4(typeInfo);
            return new ComponentPosition
            {
                X = insertPoint4.X + 184 + typeInfo.ShearbarDiameter,
                Y = insertPoint4.Y,
                Z = insertPoint4.Z
            };
        }

        /// <summary>
        /// X comes from point 2 (67.5) and point 7 takes point 3's 182.5. Y is 110 for HP and 150
        /// for any other insulating width.
        /// </summary>
        private IScComponentPosition GetInsertPosition6(ScTypeInfo typeInfo)
        {
            return new ComponentPosition
            {
                X = GetInsertPosition2(typeInfo).X,
                Y = typeInfo.InsulatingWidth == EInsulatingWidth.HP
                    ? 110
                    : 150,
                Z = 30
            };
        }

        private IScComponentPosition GetInsertPosition7(ScTypeInfo typeInfo)
        {
            return new ComponentPosition
            {
                X = GetInsertPosition3(typeInfo).X,
                Y = typeInfo.InsulatingWidth == EInsulatingWidth.HP
                    ? 110
                    : 150,
                Z = 30
            };
        }

        private IScComponentPosition GetInsertPosition8(ScTypeInfo typeInfo)
        {
            // The base Z follows the same rule as point 2, and then the element height minus 67
            // (thread 16) or 72 is added to it.
            double Z = 0;
            if ((typeInfo.MainType == "SDV" || typeInfo.MainType == "SMV") && typeInfo.MountingThread == 16)
            {
                Z = 40;
            }
            else if (typeInfo.MainType == "SDV" && typeInfo.MountingThread == 22)
            {
                Z = 36;
            }
            else { Z = 40; }

            // Example: height code 20 gives Height 200. With thread 16 that is 200 - 67 = 133, so
            // an SMV ends at Z 40 + 133 = 173.
            double height = typeInfo.Height
                                - (typeInfo.MountingThread == 16 ? 67 : 72);

            return new ComponentPosition
            {
                X = typeInfo.MainType == "SZV" ? 0 : 90,
                Y = typeInfo.MountingThread == 16 ? -74 : -89,
                Z = Z + height
            };
        }

        /// <summary>
        /// Same as point 8 except for the non-SZV X of 160, so the two points are 70 apart. For SZV
        /// both sit at X 0.
        /// </summary>
        private IScComponentPosition GetInsertPosition9(ScTypeInfo typeInfo)
        {
            double Z = 0;
            if ((typeInfo.MainType == "SDV" || typeInfo.MainType == "SMV") && typeInfo.MountingThread == 16)
            {
                Z = 40;
            }
            else if (typeInfo.MainType == "SDV" && typeInfo.MountingThread == 22)
            {
                Z = 36;
            }
            else { Z = 40; }

            double height = typeInfo.Height
                                - (typeInfo.MountingThread == 16 ? 67 : 72);

            return new ComponentPosition
            {
                X = typeInfo.MainType == "SZV" ? 0 : 160,
                Y = typeInfo.MountingThread == 16 ? -74 : -89,
                Z = Z + height
            };
        }

        /// <summary>
        /// Builds a new Regex on each call. The pattern is anchored only at the start, so text
        /// after the two height digits is ignored, and the -&lt;TB&gt;M&lt;MT&gt; part is optional.
        /// </summary>
        private static Regex createRegex()
        {
            return new Regex(@"^(?<Prefix>HIT)-(?<JointWidth>HP|SP) (?<MainType>SDV|SMV|SZV)(?:-(?<TB>\d)M(?<MT>\d\d))?-(?<SB>\d\d)(?<SBD>\d\d)-(?<Height>\d\d)");
        }

        /// <summary>
        /// Example: HIT-HP SDV-4M16-0612-20 gives HP, SDV, 6 shear bars of diameter 12, height 200,
        /// 4 tension bars, thread 16 and tension bar diameter 14. Returns null on no match.
        /// </summary>
        private ScTypeInfo GetTypeInfo(string type)
        {
            var match = createRegex().Match(type);
            if (match.Success)
            {
                var result = new ScTypeInfo(type)
                {
                    InsulatingWidth = (EInsulatingWidth)System.Enum.Parse(typeof(EInsulatingWidth), match.Groups["JointWidth"].Value, true),
                    MainType = match.Groups["MainType"].Value,
                    Shearbars = int.Parse(match.Groups["SB"].Value),
                    ShearbarDiameter = int.Parse(match.Groups["SBD"].Value),
                    Height = int.Parse(match.Groups["Height"].Value) * 10,
                };
                // For SZV, Tensionbars, MountingThread and TensionbarDiameter keep their default
                // of 0. Other main types need the optional group, because int.Parse throws a
                // FormatException on its empty value.
                if (!string.Equals(result.MainType, "SZV"))
                {
                    result.Tensionbars = int.Parse(match.Groups["TB"].Value);
                    result.MountingThread = int.Parse(match.Groups["MT"].Value);
                    result.TensionbarDiameter = result.MountingThread - 2;
                }
                return result;
            }

            return null;
        }
    }
}
