namespace HIT.Graphics3D
{
    /// <summary>
    /// The values of a CSB connector block (CsbHit2Mesh.Data). The mesh builds the block from
    /// fixed millimetre sizes, so no value is read from it.
    /// </summary>
    internal class CsbData
    {
    }
}
