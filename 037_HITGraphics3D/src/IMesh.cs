/*
 * Exposes a mesh's MeshGeometry3D together with an AutoRefresh flag that callers can read and set.
 */
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    internal interface IMesh
    {
        bool AutoRefresh
        {
            get; set;
        }

        MeshGeometry3D Geometry
        {
            get;
        }
    }
}
