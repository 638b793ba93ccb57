/*
 * Serializable resistance value with moment and shear capacities and their unit labels, built from
 * either a primary or a fallback resistance row.
 */
using System;
using System.Xml.Serialization;
using HIT.Contract;
using HIT.Data.Models.Resistance;

namespace HIT.Data
{
    [Serializable]
    internal sealed class HitResistance : IHitResistance
    {
        /// <summary>
        /// Public parameterless constructor keeps the type creatable by XmlSerializer and by object
        /// initializers.
        /// </summary>
        public HitResistance()
        {
        }

        public double M1 { get; set; }
        public double M2 { get; set; }
        public double V1 { get; set; }
        public double V2 { get; set; }
        public string UnitM { get; set; }
        public string UnitV { get; set; }
        public double UtilM { get; set; }
        public double UtilV { get; set; }

        /// <summary>
        /// Returns null for null input; otherwise copies the four values and fixes the units to
        /// kNm/m and kN/m. UtilM and UtilV are not set here and stay 0.
        /// </summary>
        public static HitResistance From(Resistance resistance)
        {
            if (resistance == null)
                return null;

            return new HitResistance
            {
                M1 = resistance.M1.Value,
                M2 = resistance.M2.Value,
                V1 = resistance.V1.Value,
                V2 = resistance.V2.Value,
                UnitM = "kNm/m",
                UnitV = "kN/m"
            };
        }

        /// <summary>
        /// Mirror of the overload above for FallbackResistance, with the same null rule and units.
        /// </summary>
        public static HitResistance From(FallbackResistance fallbackResistance)
        {
            if (fallbackResistance == null)
                return null;

            return new HitResistance
            {
                M1 = fallbackResistance.M1.Value,
                M2 = fallbackResistance.M2.Value,
                V1 = fallbackResistance.V1.Value,
                V2 = fallbackResistance.V2.Value,
                UnitM = "kNm/m",
                UnitV = "kN/m"
            };
        }
    }
}
