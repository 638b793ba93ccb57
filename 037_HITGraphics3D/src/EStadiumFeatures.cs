namespace HIT.Graphics3D
{
    /// <summary>
    /// Opening type
    /// </summary>
    public enum OpeningType
    {
        /// <summary>
        /// NULL is the default value zero, so an uninitialised field reads as this value.
        /// </summary>
        NULL,
        SW,
        SE,
        NO,
        NW,
        SM,
        NM,
    }
    /// <summary>
    /// Pillar type
    /// </summary>
    public enum PillarType
    {
        /// <summary>
        /// Values have no explicit numbers, so reordering members changes any stored values.
        /// </summary>
        RoundPillar,
        SquarePillar,
    }
    /// <summary>
    /// Pillar orientation
    /// </summary>
    public enum PillarOrientation
    {
        NW,
        NE,
        SW,
        SE,
        MW,
        ME,
    }
}
