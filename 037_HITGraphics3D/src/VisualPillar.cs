/*
 * Draws one pillar under a balcony: a cylinder mesh for round pillars and a box mesh otherwise,
 * coloured with the same diffuse colour on both faces. Sizes come from a VirtualPillar that is
 * refreshed on every Refresh. Placement is set through Center offsets computed from corner points
 * of the balcony's bottom side, and the orientation chooses which point is used. The constructor
 * already calls Refresh, so the point list must be filled before the pillar is created.
 */
namespace HIT.Graphics3D
{
    using HIT.Project;
    using HIT.Services;
    using System.Collections.Generic;
    using System.Windows.Media;
    using System.Windows.Media.Media3D;

    public class VisualPillar : VisualElementBase
    {
        #region Fields
        GeometryModel3D _geometryModel;
        Petzold.Media3D.CylinderMesh _cylinderMesh;
        SquaredPillarMesh _squaredPillarMesh;
        VirtualPillar _virtualPillar;
        PillarOrientation _orientation;
        PillarType _type;
        /// <summary>
        /// Indexed directly: squared pillars read only point 0, while round pillars read points 0
        /// to 5 depending on orientation and geometry case, so SW needs at least six entries.
        /// </summary>
        List<Point3D> _balconyBottomSide;
        #endregion Fields

        #region Constructors
        public VisualPillar(Color color, PillarType type, PillarOrientation orientation, List<Point3D> balconyBottomSide)
        {
            _type = type;
            _orientation = orientation;
            _balconyBottomSide = balconyBottomSide;

            DiffuseMaterial material = new DiffuseMaterial(new SolidColorBrush(color));
            // Front and back faces each get their own material instance with the same colour.
            DiffuseMaterial material2 = new DiffuseMaterial(new SolidColorBrush(color));

            _virtualPillar = new VirtualPillar();

            _geometryModel = new GeometryModel3D();
            _geometryModel.Material = material;
            _geometryModel.BackMaterial = material2;

            // Only the mesh matching _type is created; Refresh branches on the same field, so the
            // other mesh stays null and is never touched.
            if(_type == PillarType.RoundPillar)
            {
                _cylinderMesh = new Petzold.Media3D.CylinderMesh();
                _geometryModel.Geometry = _cylinderMesh.Geometry;
            }
            else
            {
                _squaredPillarMesh = new SquaredPillarMesh();
                _geometryModel.Geometry = _squaredPillarMesh.Geometry;
            }

            Model.Children.Add(_geometryModel);

            // Called last, after the geometry is attached, so a new pillar is sized and placed
            // straight away.
            Refresh();
        }
        #endregion Constructors

        #region Methods
        public override void Refresh()
        {
            // Must run first so that X, Y, Z and LSt reflect the current project before they are
            // copied into the mesh.
            _virtualPillar.Refresh();

            if(_type == PillarType.RoundPillar)
                SetRoundPillar();
            else
                SetSquaredPillar();
        }

        void SetSquaredPillar()
        {
            _squaredPillarMesh.AutoRefresh = false;
            _squaredPillarMesh.Width = _virtualPillar.X;
            _squaredPillarMesh.Height = _virtualPillar.Y;
            _squaredPillarMesh.Depth = _virtualPillar.Z;
            _squaredPillarMesh.AutoRefresh = true;

            // Y sits the pillar height below the balcony point, and Z adds LSt plus half the
            // depth: point (0, 3, 1) with Y 2.5, Z 0.3 and LSt 0.2 gives offsets (0, 0.5, 1.35).
            Center.OffsetX = _balconyBottomSide[0].X;
            Center.OffsetY = _balconyBottomSide[0].Y - _virtualPillar.Y;
            Center.OffsetZ = _balconyBottomSide[0].Z + _virtualPillar.LSt + _virtualPillar.Z / 2;
        }

        void SetRoundPillar()
        {
            // Y becomes the cylinder length, and the radius is half of X, so X acts as the
            // diameter.
            _cylinderMesh.Length = _virtualPillar.Y;
            _cylinderMesh.Radius = _virtualPillar.X / 2;

            // Each orientation is tested separately; when no branch matches, including SE with a
            // case other than Case4 or Case5, Center keeps its previous offsets.
            if(_orientation == PillarOrientation.MW)
            {
                Center.OffsetX = _balconyBottomSide[0].X + _virtualPillar.X / 2;
                Center.OffsetY = _balconyBottomSide[0].Y - _virtualPillar.Y;
                Center.OffsetZ = _balconyBottomSide[0].Z + _virtualPillar.LSt;
            }

            if(_orientation == PillarOrientation.ME)
            {
                // The east pillar aligns with point 1 and moves inward by half its width, while Y
                // is still taken from point 0.
                Center.OffsetX = _balconyBottomSide[1].X - _virtualPillar.X / 2;
                Center.OffsetY = _balconyBottomSide[0].Y - _virtualPillar.Y;
                Center.OffsetZ = _balconyBottomSide[1].Z + _virtualPillar.LSt;
            }

            if(_orientation == PillarOrientation.SE)
            {
                // SE placement depends on the geometry case: Case4 uses points 1 and 2, and Case5
                // uses point 4 for both X and Z.
                if(_virtualPillar.Position.Geometry.GeometryCase == "Case4")
                {
                    Center.OffsetX = _balconyBottomSide[1].X - _virtualPillar.X / 2;
                    Center.OffsetY = _balconyBottomSide[0].Y - _virtualPillar.Y;
                    Center.OffsetZ = _balconyBottomSide[2].Z - _virtualPillar.Z / 2;
                }

                if(_virtualPillar.Position.Geometry.GeometryCase == "Case5")
                {
                    Center.OffsetX = _balconyBottomSide[4].X - _virtualPillar.X / 2;
                    Center.OffsetY = _balconyBottomSide[0].Y - _virtualPillar.Y;
                    Center.OffsetZ = _balconyBottomSide[4].Z - _virtualPillar.Z / 2;
                }
            }

            if(_orientation == PillarOrientation.SW)
            {
                // SW reads point 5, pushed half the width toward +X, and steps back half the depth
                // in Z.
                Center.OffsetX = _balconyBottomSide[5].X + _virtualPillar.X / 2;
                Center.OffsetY = _balconyBottomSide[0].Y - _virtualPillar.Y;
                Center.OffsetZ = _balconyBottomSide[5].Z - _virtualPillar.Z / 2;
            }

            if(_orientation == PillarOrientation.NE)
            {
                Center.OffsetX = _balconyBottomSide[3].X - _virtualPillar.X / 2;
                Center.OffsetY = _balconyBottomSide[0].Y - _virtualPillar.Y;
                Center.OffsetZ = _balconyBottomSide[3].Z + _virtualPillar.Z / 2;
            }
        }
        #endregion
    }
}
