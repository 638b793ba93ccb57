namespace SellaVia.Clipping.Gpc
{
    /// <summary>
    /// The boolean operation a clip runs on two polygons.
    /// </summary>
    public enum GpcOperation
    {
        /// <summary>What of the subject lies outside the clip polygon.</summary>
        Difference
    }
}
