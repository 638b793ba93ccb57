namespace HIT.Graphics3D
{
    /// <summary>The mesh of one part of a tension bar (TensionBarPartMesh, TensionBarPartScMesh).</summary>
    internal interface ITensionBarPartMesh : IMesh
    {
    }
}
