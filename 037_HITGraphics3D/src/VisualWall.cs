/*
 * Shows a wall in the 3D view. A WallTriangulatorFactory built from the view controller supplies
 * BoxTriangulator pieces, a TriangulatorMesh holds them, and one GeometryModel3D added to the base
 * Model shows the mesh's geometry after each Refresh.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.Windows.Media.Media3D;
using SellaVia.Math;
using SellaVia.Common;
using HIT.Graphics3D.Mesh;

namespace HIT.Graphics3D
{
    internal class VisualWall : VisualElementBase
    {
        private readonly WallTriangulatorFactory m_triangulatorFactory;
        private GeometryModel3D m_geometryModel;
        private readonly TriangulatorMesh m_mesh;

        public VisualWall(IViewController viewController)
        {
            this.m_triangulatorFactory = new WallTriangulatorFactory(viewController);

            this.m_mesh = new TriangulatorMesh();

            // The same material is used for front and back faces, so triangles are shaded from
            // either side.
            var material = new System.Windows.Media.Media3D.DiffuseMaterial();
            this.m_geometryModel = new GeometryModel3D();
            this.m_geometryModel.Material = material;
            this.m_geometryModel.BackMaterial = material;
            base.Model.Children.Add(this.m_geometryModel);
        }

        // Methods
        public override void Refresh()
        {
            IEnumerable<BoxTriangulator> triangulators = this.m_triangulatorFactory.GetTriangulators();
            // A null result clears the mesh to an empty set. A sequence equal element by element
            // to the current one is not reassigned, so the mesh keeps its existing triangulators.
            // The model always takes the mesh's current Geometry.
            if (triangulators == null)
            {
                this.m_mesh.Triangulators = new BoxTriangulator[0];
            }
            else if ((this.m_mesh.Triangulators == null) || !triangulators.SequenceEqual<BoxTriangulator>(this.m_mesh.Triangulators))
            {
                this.m_mesh.Triangulators = triangulators;
            }
            this.m_geometryModel.Geometry = this.m_mesh.Geometry;
        }

        // Properties
        public GeometryModel3D Wall
        {
            get { return this.m_geometryModel; }
        }
    }
}
