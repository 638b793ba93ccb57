/*
 * Holds one force for the diagram: min and max values at an offset along the base line, each with
 * its label text.
 */
namespace HIT.Printing.Fem
{
    internal class FemGraphicForce : IFemGraphicForce
    {
        public FemGraphicForce()
        {
        }
        public double Max { get; set; }
        public string MaxText { get; set; }
        public double Min { get; set; }
        public string MinText { get; set; }
        public double Offset { get; set; }
        public string OffsetText { get; set; }
    }
}
