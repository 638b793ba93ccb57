using HIT.Contract.Sc;


namespace HIT.Data.Graphic.Sc
{
    /// <summary>
    /// Beschreibt die Position eines Bauteils eine Darstelung
    /// näher.
    /// </summary>
    public class ComponentPosition : IScComponentPosition
    {
        /// <summary>
        /// Coordinates of a component's start point; default is the origin.
        /// </summary>
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }
}
