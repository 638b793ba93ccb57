/*
 * Bundles M1, M2, V1, V2, a maximum utilization and a delta into one value-type query argument,
 * with each defaulting to zero or null.
 */
namespace HIT.Data.Query
{
    public struct ResistanceQueryParameter
    {
        public double M1 { get; set; }

        public double M2 { get; set; }

        public double V1 { get; set; }

        public double V2 { get; set; }

        public double MaximumUtilization { get; set; }

        public double Delta { get; set; }
    }
}
