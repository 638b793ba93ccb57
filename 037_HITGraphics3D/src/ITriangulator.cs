/*
 * Declares two triangulation entry points: one fills given vertex, normal, index and texture
 * collections, the other returns a MeshGeometry3D.
 */
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    internal interface ITriangulator
    {
        void Triangulate(Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures);

        MeshGeometry3D Triangulate();
    }
}
