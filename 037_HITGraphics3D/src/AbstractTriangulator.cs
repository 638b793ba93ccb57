/*
 * Builds a WPF MeshGeometry3D by detaching its four new, empty collections, letting the abstract
 * Triangulate overload fill them, and then attaching them back.
 */
using System.Diagnostics;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract;

namespace HIT.Graphics3D {

  internal abstract class AbstractTriangulator: ITriangulator {
   
    [DebuggerStepThrough]
    public MeshGeometry3D Triangulate() {
      var res = new MeshGeometry3D();

      var pos=res.Positions;
      var nrm=res.Normals;
      var ind=res.TriangleIndices;
      var tex=res.TextureCoordinates;

      res.Positions = null;
      res.Normals = null;
      res.TriangleIndices = null;
      res.TextureCoordinates = null;

      this.Triangulate(pos, nrm, ind, tex);

      res.TextureCoordinates=tex;
      res.TriangleIndices=ind;
      res.Normals=nrm;
      res.Positions=pos;

      return res;
    }

    /// <summary>
    /// Subclasses append positions, normals, indices and texture points to the collections they are
    /// given; the parameterless Triangulate passes the empty ones of a new mesh.
    /// </summary>
    public abstract void Triangulate(Point3DCollection vertices,  Vector3DCollection normals,  Int32Collection indices,  PointCollection textures);
  }
}
