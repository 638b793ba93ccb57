/*
 * Builds a balcony slab: a SlabMesh sized from a VirtualSlab, plus thin border strips along each
 * side that the slab reports as open. Refresh copies the dimensions, openness flags and opening
 * data into the mesh. For geometry cases Case1_1, Case1_2 and Case1_3 it removes the slab geometry
 * and clears the border groups instead. The mesh's Triangulated event drives the rest: it clears
 * the border groups, builds a strip for each opening segment of every open side, merges those
 * strips into the slab mesh through AddGeometry, and then applies the Case5 offset. Strip size and
 * placement come from the mesh's own width, depth, height and contour points.
 */
namespace HIT.Graphics3D
{
    using SellaVia.Math;
    using SellaVia.Measurement;
    using HIT.Services;
    using System;
    using System.Windows.Media;
    using System.Windows.Media.Media3D;

    internal class VisualSlab : VisualElementBase
    {
        #region Constructors
        public VisualSlab()
        {
            _virtualSlab = new VirtualSlab();

            _slabMesh = new SlabMesh();
            // Subscribed before any Refresh, so border building follows every triangulation the
            // mesh reports.
            _slabMesh.Triangulated += _slabMesh_Triangulated;

            DiffuseMaterial material = new DiffuseMaterial();

            _slabGeometry = new GeometryModel3D();
            Model.Children.Add(_slabGeometry);

            _rearBorderGeometry = new Model3DGroup();
            _frontBorderGeometry = new Model3DGroup();
            _leftBorderGeometry = new Model3DGroup();
            _rightBorderGeometry = new Model3DGroup();

            Model.Children.Add(_rearBorderGeometry);
            Model.Children.Add(_frontBorderGeometry);
            Model.Children.Add(_leftBorderGeometry);
            Model.Children.Add(_rightBorderGeometry);
        }
        #endregion Constructors

        #region Properties
        // the geometry of the slab
        public GeometryModel3D Slab
        {
            get
            {
                return _slabGeometry;
            }
        }
        #endregion Properties

        #region Methods
        public override void Refresh()
        {
            _virtualSlab.Refresh();

            // These three cases show no slab at all, so the geometry is removed and the mesh
            // inputs below are left untouched.
            if(_virtualSlab.Position.Geometry.GeometryCase == "Case1_1" ||
               _virtualSlab.Position.Geometry.GeometryCase == "Case1_2" ||
               _virtualSlab.Position.Geometry.GeometryCase == "Case1_3")
            {
                _slabGeometry.Geometry = null;

                _rearBorderGeometry.Children.Clear();
                _frontBorderGeometry.Children.Clear();
                _leftBorderGeometry.Children.Clear();
                _rightBorderGeometry.Children.Clear();
                return;
            }

            _slabMesh.AutoRefresh = false;
            _slabMesh.Width = _virtualSlab.X;
            // The insulating width follows the HIT element depth, the same value later used to
            // offset the front border and the Case5 position.
            _slabMesh.InsulatingWidth = Graphic3DManager.GetHITElementDepth();
            _slabMesh.Height = _virtualSlab.Y;
            _slabMesh.Depth = _virtualSlab.Z;
            _slabMesh.FrontOpen = _virtualSlab.FrontOpen;
            _slabMesh.RearOpen = _virtualSlab.RearOpen;
            _slabMesh.LeftOpen = _virtualSlab.LeftOpen;
            _slabMesh.RightOpen = _virtualSlab.RightOpen;

            _slabMesh.OpeningType = _virtualSlab.Opening;
            _slabMesh.OpeningWidth = _virtualSlab.OpeningX;
            _slabMesh.OpeningDepth = _virtualSlab.OpeningZ;
            _slabMesh.AutoRefresh = true;

            // Assigned after the mesh inputs, and it also restores the geometry after an earlier
            // Case1 refresh set it to null.
            _slabGeometry.Geometry = _slabMesh.Geometry;
        }

        void SetRearBorder()
        {
            // Each entry is one opening segment, given by two end points whose X values bound a
            // strip of length |x2 - x1|.
            foreach(Point3D[] p in _slabMesh.RearContourOpening)
            {
                double x1 = p[0].X;
                double x2 = p[1].X;

                double hitElementDepth = Graphic3DManager.GetHITElementDepth();

                // The size holds length, a fixed thickness of 0.05 and the slab height; the
                // rotation below turns the thickness toward Z and the height toward Y.
                Vector3D borderSize = new Vector3D(System.Math.Abs(x2 - x1), 0.05, _slabMesh.Height);

                EdgeTriangulator border = getEdgeTriangulator(new Point3D(), borderSize);

                MeshGeometry3D borderMesh = border.Triangulate();

                Transform3DGroup transform = new Transform3DGroup();
                TranslateTransform3D translateTransform = new TranslateTransform3D();
                RotateTransform3D rotateTransform = new RotateTransform3D();

                // Lower X plus half the strip length is the segment midpoint: x1 1.2 and x2 0.4
                // give 0.4 + 0.4 = 0.8.
                translateTransform.OffsetX = System.Math.Min(x1, x2) + border.Size.X / 2;
                // Placed half a thickness in front of the slab bounds' minimum Z, so the strip
                // lies just outside the rear face.
                translateTransform.OffsetZ = _slabMesh.Geometry.Bounds.Location.Z - border.Size.Y/2;

                rotateTransform.Rotation = new AxisAngleRotation3D(new Vector3D(1, 0, 0), -90);

                // Transform3DGroup applies its children in order, so the strip is rotated about
                // the origin first and then moved; reversing the order would swing the offset
                // around the X axis.
                transform.Children.Add(rotateTransform);
                transform.Children.Add(translateTransform);

                _slabMesh.AddGeometry(borderMesh, transform);
            }
        }

        void SetFrontBorder()
        {
            foreach(Point3D[] p in _slabMesh.FrontContourOpening)
            {
                double x1 = p[0].X;
                double x2 = p[1].X;
                double hitElementDepth = Graphic3DManager.GetHITElementDepth();

                Vector3D borderSize = new Vector3D(System.Math.Abs(x2 - x1), 0.05, _slabMesh.Height);

                EdgeTriangulator border = getEdgeTriangulator(new Point3D(), borderSize);

                MeshGeometry3D borderMesh = border.Triangulate();

                Transform3DGroup transform = new Transform3DGroup();
                TranslateTransform3D translateTransform = new TranslateTransform3D();
                RotateTransform3D rotateTransform = new RotateTransform3D();

                // Mirrors the rear strip: the larger X minus half the length gives the same
                // midpoint.
                translateTransform.OffsetX = System.Math.Max(x1, x2) - border.Size.X / 2;
                // The strip is pushed to the front edge, half the slab depth forward, then
                // adjusted by half a thickness and back by half the HIT element depth.
                translateTransform.OffsetZ = _slabMesh.Depth/2 + border.Size.Y/2 - hitElementDepth / 2;

                rotateTransform.Rotation = new AxisAngleRotation3D(new Vector3D(1, 0, 0), 90);

                transform.Children.Add(rotateTransform);
                transform.Children.Add(translateTransform);

                _slabMesh.AddGeometry(borderMesh, transform);
            }
        }

        void SetLeftBorder()
        {
            foreach(Point3D[] p in _slabMesh.LeftContourOpening)
            {
                double z1 = p[0].Z;
                double z2 = p[1].Z;

                double hitElementDepth = Graphic3DManager.GetHITElementDepth();

                Vector3D borderSize = new Vector3D(System.Math.Abs(z2 - z1), 0.05, _slabMesh.Height);

                EdgeTriangulator border = getEdgeTriangulator(new Point3D(), borderSize);

                MeshGeometry3D borderMesh = border.Triangulate();

                Transform3DGroup transform = new Transform3DGroup();
                TranslateTransform3D translateTransform = new TranslateTransform3D();
                RotateTransform3D rotateTransform = new RotateTransform3D();
                RotateTransform3D rotateTransform2 = new RotateTransform3D();

                // Sits half a thickness outside the slab's left edge at -Width/2.
                translateTransform.OffsetX = -_slabMesh.Width/2 - border.Size.Y / 2;
                translateTransform.OffsetZ = System.Math.Min(z1, z2) + border.Size.X / 2;

                // The first rotation stands the strip upright; the second, about Y, turns its
                // length from X to Z so it runs along the side.
                rotateTransform.Rotation = new AxisAngleRotation3D(new Vector3D(1, 0, 0), -90);
                rotateTransform2.Rotation = new AxisAngleRotation3D(new Vector3D(0, 1, 0), 90);

                transform.Children.Add(rotateTransform);
                transform.Children.Add(rotateTransform2);
                transform.Children.Add(translateTransform);

                _slabMesh.AddGeometry(borderMesh, transform);
            }
        }

        void SetRightBorder()
        {
            foreach(Point3D[] p in _slabMesh.RightContourOpening)
            {
                double z1 = p[0].Z;
                double z2 = p[1].Z;
                double hitElementDepth = Graphic3DManager.GetHITElementDepth();

                Vector3D borderSize = new Vector3D(System.Math.Abs(z2 - z1), 0.05, _slabMesh.Height);

                EdgeTriangulator border = getEdgeTriangulator(new Point3D(), borderSize);

                MeshGeometry3D borderMesh = border.Triangulate();

                Transform3DGroup transform = new Transform3DGroup();
                TranslateTransform3D translateTransform = new TranslateTransform3D();
                RotateTransform3D rotateTransform = new RotateTransform3D();
                RotateTransform3D rotateTransform2 = new RotateTransform3D();

                // Mirror of the left border: half a thickness outside +Width/2, with the midpoint
                // taken from the larger Z.
                translateTransform.OffsetX = _slabMesh.Width/2 + border.Size.Y / 2;
                translateTransform.OffsetZ = System.Math.Max(z1, z2) - border.Size.X / 2;

                rotateTransform.Rotation = new AxisAngleRotation3D(new Vector3D(1, 0, 0), 90);
                rotateTransform2.Rotation = new AxisAngleRotation3D(new Vector3D(0, 1, 0), 90);

                transform.Children.Add(rotateTransform);
                transform.Children.Add(rotateTransform2);
                transform.Children.Add(translateTransform);

                _slabMesh.AddGeometry(borderMesh, transform);
            }
        }

        void TransformPosition()
        {
            // Every transform is reset first, so any case other than Case5 leaves the slab and
            // borders at the origin.
            _slabGeometry.Transform = null;
            _rearBorderGeometry.Transform = null;
            _frontBorderGeometry.Transform = null;
            _leftBorderGeometry.Transform = null;
            _rightBorderGeometry.Transform = null;

            if(_virtualSlab.Position.Geometry.GeometryCase == "Case5")
            {
                Transform3DGroup transform3DGroup = new Transform3DGroup();
                TranslateTransform3D translate3D = new TranslateTransform3D();
                // Case5 shifts all five models by one shared offset: Lkx 2, Lky 1, BalconyZ 3 and
                // depth 0.1 give X = -1 - 0.05 = -1.05 and Z = 1.5 - 1 - 0.05 = 0.45.
                translate3D.OffsetX = -_virtualSlab.Lkx / 2 - Graphic3DManager.GetHITElementDepth() / 2;
                translate3D.OffsetZ = _virtualSlab.BalconyZ / 2 - _virtualSlab.Lky - Graphic3DManager.GetHITElementDepth() / 2;
                transform3DGroup.Children.Add(translate3D);
                _slabGeometry.Transform = transform3DGroup;
                _rearBorderGeometry.Transform = transform3DGroup;
                _frontBorderGeometry.Transform = transform3DGroup;
                _leftBorderGeometry.Transform = transform3DGroup;
                _rightBorderGeometry.Transform = transform3DGroup;
            }
        }
        #endregion Methods

        #region Methods
        /// <summary>
        /// Subdivisions are ten per unit on each axis, with at least 5 along the length and at
        /// least 1 elsewhere: size (0.8, 0.05, 0.2) gives 8, 1 (since (int)0.5 is 0) and 2, and a
        /// length of 0.3 is raised from 3 to 5.
        /// </summary>
        EdgeTriangulator getEdgeTriangulator(Point3D center, Vector3D size)
        {
            return new EdgeTriangulator(center, 
                                        size, 
                                        System.Math.Max((int)(size.X * 10), 5), 
                                        System.Math.Max((int)(size.Y * 10), 1), 
                                        System.Math.Max((int)(size.Z * 10), 1))
            {
                // Only Bottom, Front, Back and Top are flagged as closed.
                ClosedSides = EBoxSide.Bottom | EBoxSide.Front | EBoxSide.Back | EBoxSide.Top
            };
        }
        void _slabMesh_Triangulated(object sender, EventArgs e)
        {
            // The border groups are cleared before every rebuild, so strips from earlier openings
            // don't build up.
            _rearBorderGeometry.Children.Clear();
            _frontBorderGeometry.Children.Clear();
            _leftBorderGeometry.Children.Clear();
            _rightBorderGeometry.Children.Clear();

            if(_slabMesh.RearOpen)
                SetRearBorder();

            if(_slabMesh.FrontOpen)
                SetFrontBorder();

            if(_slabMesh.LeftOpen)
                SetLeftBorder();

            if(_slabMesh.RightOpen)
                SetRightBorder();

            // Runs after the borders so that the Case5 offset, or the reset to none, applies to
            // the freshly built state.
            TransformPosition();
        }
        #endregion Methods
        #region Instance Variables
        SlabMesh _slabMesh;
        GeometryModel3D _slabGeometry;
        Model3DGroup _rearBorderGeometry;
        Model3DGroup _frontBorderGeometry;
        Model3DGroup _leftBorderGeometry;
        Model3DGroup _rightBorderGeometry;
        VirtualSlab _virtualSlab;
        #endregion Instance Variables
        #region Class Variables
        static readonly Linear DEFAULT_BORDER_VALUE = Linear.Create(0.5, Linear.m);
        #endregion Class Variables
    }
}
