using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    /// <summary>
    /// One mesh with its material (front and back) as a part of a 3D model. It turns about its
    /// own origin before Center and Transformation move it.
    /// </summary>
    internal class MeshWrapper3D<T> : AGraphic3DBase where T : IMesh
    {
        public MeshWrapper3D(T mesh, Material material) : base(true)
        {
            m_mesh = mesh;
            Content.Children.Add(new GeometryModel3D(mesh.Geometry, material) { BackMaterial = material });
        }

        private readonly T m_mesh;

        /// <summary>Whether the mesh is rebuilt when one of its values changes.</summary>
        public bool AutoRefresh
        {
            get { return m_mesh.AutoRefresh; }
            set { m_mesh.AutoRefresh = value; }
        }
    }
}
