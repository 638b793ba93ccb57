/*
 * Bundles the element filter values (height, length, concrete, insulating width name and main
 * type) into one value-type query argument.
 */
namespace HIT.Data.Query
{
    public struct ElementQueryParameter
    {
        public double Height { get; set; }

        public double Length { get; set; }

        public string Concrete { get; set; }

        public string InsulatingWidthName { get; set; }

        public string MainType { get; set; }
    }
}
