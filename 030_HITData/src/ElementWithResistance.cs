/*
 * Flattens a loaded resistance graph into one flat element record that carries dimensions, bar
 * data, M and V values and an optional fallback resistance. The factory reads Resistance or
 * FallbackResistance through Concrete, Height, Diameter, Properties and MainType, so each of these
 * links must already be loaded, as the LoadWith chain in HitSearchConnection.GetResistances does.
 * A null link throws NullReferenceException.
 */
using HIT.Contract;
using HIT.Data.Models.Resistance;

namespace HIT.Data
{
    /// <summary>
    /// Mutable data holder handed out as IHitElementWithResistance; HitElementWithResistanceFactory
    /// fills every property.
    /// </summary>
    internal sealed class HitElementWithResistance : IHitElementWithResistance
    {
        public string MainType { get; set; }

        public int Csb { get; set; }

        public int Tb { get; set; }

        public int Sb { get; set; }

        public double Length { get; set; }

        public double ShearbarDiameter { get; set; }

        public double TensionbarDiameter { get; set; }

        public bool Exclude50 { get; set; }

        public bool Exclude25 { get; set; }

        public double Height { get; set; }

        public string Concrete { get; set; }

        public double M1 { get; set; }

        public double M2 { get; set; }

        public double V1 { get; set; }

        public double V2 { get; set; }

        /// <summary>
        /// Null when built from a Resistance without a fallback; for an element built from a
        /// fallback row it repeats that row's own M and V values with fixed units.
        /// </summary>
        public IHitResistance FallbackResistance { get; set; }

        /// <summary>
        /// True only when the element itself came from a FallbackResistance row.
        /// </summary>
        public bool IsFallbackResistance { get; set; }
    }

    internal sealed class HitElementWithResistanceFactory
    {
        /// <summary>
        /// Copies the primary resistance and converts the optional fallback separately, so passing
        /// null, as the search connection does, leaves FallbackResistance null.
        /// </summary>
        public HitElementWithResistance CreateFromResistance(Resistance resistance, FallbackResistance fallback = null)
        {
            return new HitElementWithResistance
            {
                M1 = resistance.M1.Value,
                M2 = resistance.M2.Value,
                V1 = resistance.V1.Value,
                V2 = resistance.V2.Value,
                Concrete = resistance.Concrete.Name,
                Height = resistance.Height.Height,
                ShearbarDiameter = resistance.Height.Diameter.QsD,
                TensionbarDiameter = resistance.Height.Diameter.ZsD,
                Exclude25 = resistance.Height.Diameter.QuartersExcluded,
                Exclude50 = resistance.Height.Diameter.ExcludedHalve,
                Sb = resistance.Height.Diameter.Properties.SB,
                Tb = resistance.Height.Diameter.Properties.TB,
                Csb = resistance.Height.Diameter.Properties.CSB,
                Length = resistance.Height.Diameter.Properties.Length,
                MainType = resistance.Height.Diameter.Properties.MainType.Name,
                FallbackResistance = HitResistance.From(fallback),
                IsFallbackResistance = false
            };
        }

        /// <summary>
        /// Same mapping for a fallback row, except that the row also serves as its own
        /// FallbackResistance and the flag is set, so callers can tell fallback hits from primary
        /// ones.
        /// </summary>
        public HitElementWithResistance CreateFromResistance(FallbackResistance resistance)
        {
            return new HitElementWithResistance
            {
                M1 = resistance.M1.Value,
                M2 = resistance.M2.Value,
                V1 = resistance.V1.Value,
                V2 = resistance.V2.Value,
                Concrete = resistance.Concrete.Name,
                Height = resistance.Height.Height,
                ShearbarDiameter = resistance.Height.Diameter.QsD,
                TensionbarDiameter = resistance.Height.Diameter.ZsD,
                Exclude25 = resistance.Height.Diameter.QuartersExcluded,
                Exclude50 = resistance.Height.Diameter.ExcludedHalve,
                Sb = resistance.Height.Diameter.Properties.SB,
                Tb = resistance.Height.Diameter.Properties.TB,
                Csb = resistance.Height.Diameter.Properties.CSB,
                Length = resistance.Height.Diameter.Properties.Length,
                MainType = resistance.Height.Diameter.Properties.MainType.Name,
                FallbackResistance = HitResistance.From(resistance),
                IsFallbackResistance = true
            };
        }
    }
}
