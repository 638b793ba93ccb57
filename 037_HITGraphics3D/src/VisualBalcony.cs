/*
 * Shows a balcony slab as a WPF 3D model: a BalconyMesh sized from a VirtualBalcony, plus yellow
 * pillars for point supports. Refresh copies the current dimensions from the VirtualBalcony into
 * the mesh and installs its geometry. When the mesh reports Triangulated, the bearing pillars are
 * rebuilt and the Case4 offset is applied, so both follow each new triangulation. Case1_1 to
 * Case1_3 show nothing.
 */
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Project;
using SellaVia.Log;
using SellaVia.Measurement;
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    internal class VisualBalcony : VisualElementBase
    {
        private BalconyMesh _balconyMesh;
        private GeometryModel3D _geometryModel;
        private VirtualBalcony _virtualBalcony;
        /// <summary>
        /// Holds only the bearing pillars, kept apart from the slab model so SetBearings can clear
        /// and refill them without touching the mesh.
        /// </summary>
        private Model3DGroup _bearings;


        public VisualBalcony()
        {

            _virtualBalcony = new VirtualBalcony();

            _balconyMesh = new BalconyMesh();
            _balconyMesh.Triangulated += new MeshBase.TriangulatedEventHandler(_balconyMesh_Triangulated);

            // One DiffuseMaterial instance serves as both front and back material, so both faces
            // share it.
            DiffuseMaterial material = new DiffuseMaterial();

            _geometryModel = new GeometryModel3D();
            _geometryModel.Material = material;
            _geometryModel.BackMaterial = material;

            // The slab model and the bearing group both sit inside Model and so share the centre
            // and rotation transforms set up by VisualElementBase.
            Model.Children.Add(_geometryModel);

            _bearings = new Model3DGroup();
            Model.Children.Add(_bearings);

        }

        public  GeometryModel3D Balcony
        {
            get
            {
                return _geometryModel;
            }
        }
        #region IView3D Member

        public override void Refresh()
        {
            _virtualBalcony.Refresh();

            // The Case1 variants have no balcony: the geometry and pillars are removed, and the
            // mesh keeps its previous dimensions.
            if (_virtualBalcony.Position.Geometry.GeometryCase == "Case1_1" || _virtualBalcony.Position.Geometry.GeometryCase == "Case1_2" || _virtualBalcony.Position.Geometry.GeometryCase == "Case1_3")
            {
                _geometryModel.Geometry = null;
                _bearings.Children.Clear();
                return ;
            }


            // AutoRefresh stays off while the five dimensions are written and is switched back on
            // only after all of them are set.
            _balconyMesh.AutoRefresh = false;

            _balconyMesh.Width = _virtualBalcony.X;
            _balconyMesh.Height = _virtualBalcony.Y;
            _balconyMesh.Depth = _virtualBalcony.Z;
            _balconyMesh.OpeningWidth = _virtualBalcony.OpeningX;
            _balconyMesh.OpeningDepth = _virtualBalcony.OpeningZ;
            _balconyMesh.AutoRefresh = true;

            _geometryModel.Geometry = _balconyMesh.Geometry;

        }
        #endregion


        #region

        private void SetBearings()
        {
            // Pillars are rebuilt from scratch each time and are positioned against the mesh's
            // BottomSide.
            _bearings.Children.Clear();

            #region Case6

            if (_virtualBalcony.Position.Geometry.GeometryCase == "Case6")
            {
                SellaVia.Common.IComponentDesc icd = _virtualBalcony.Position.Bearing.GetComponent<HitBearingCase6>();

                // Case6 with point support gets two round pillars at MW and ME; without it, it
                // gets one square pillar at NW.
                if (((HitBearingCase6)icd).PointSupport == true)
                {
                    VisualPillar pillarW = new VisualPillar(Colors.Yellow, PillarType.RoundPillar, PillarOrientation.MW, _balconyMesh.BottomSide);
                    _bearings.Children.Add(pillarW.Content);


                    VisualPillar pillarE = new VisualPillar(Colors.Yellow, PillarType.RoundPillar, PillarOrientation.ME, _balconyMesh.BottomSide);
                    _bearings.Children.Add(pillarE.Content);

                }
                else
                {
                    VisualPillar pillar = new VisualPillar(Colors.Yellow, PillarType.SquarePillar, PillarOrientation.NW, _balconyMesh.BottomSide);
                    _bearings.Children.Add(pillar.Content);
                }
            }

            #endregion Case6

            #region Case4

            if (_virtualBalcony.Position.Geometry.GeometryCase == "Case4")
            {

                SellaVia.Common.IComponentDesc icd = _virtualBalcony.Position.Bearing.GetComponent<HitBearingCase4>();

                if (((HitBearingCase4)icd).CornerPointSupport == true)
                {
                    VisualPillar pillar = new VisualPillar(Colors.Yellow, PillarType.RoundPillar, PillarOrientation.SE, _balconyMesh.BottomSide);
                    _bearings.Children.Add(pillar.Content);
                }
            }

            #endregion


            #region Case5
            if (_virtualBalcony.Position.Geometry.GeometryCase == "Case5")
            {
                SellaVia.Common.IComponentDesc icd = _virtualBalcony.Position.Bearing.GetComponent<HitBearingCase5>();

                // The three Case5 supports are checked independently, so up to three round pillars
                // may be added; the corner flag is read through HitBearingCase4.
                if (((icd as HitBearingCase5) as HitBearingCase4).CornerPointSupport == true)
                {
                    VisualPillar pillar = new VisualPillar(Colors.Yellow, PillarType.RoundPillar, PillarOrientation.SE, _balconyMesh.BottomSide);
                    _bearings.Children.Add(pillar.Content);
                }

                if ((icd as HitBearingCase5).LeftPointSupport == true)
                {
                    VisualPillar pillar = new VisualPillar(Colors.Yellow, PillarType.RoundPillar, PillarOrientation.SW, _balconyMesh.BottomSide);
                    _bearings.Children.Add(pillar.Content);

                }

                if ((icd as HitBearingCase5).RightPointSupport == true)
                {
                    VisualPillar pillar = new VisualPillar(Colors.Yellow, PillarType.RoundPillar, PillarOrientation.NE, _balconyMesh.BottomSide);
                    _bearings.Children.Add(pillar.Content);
                }

            }
            #endregion

        }

        private void TransformPosition()
        {
            // Transforms are cleared first, so a balcony that is no longer Case4 loses the offset.
            _geometryModel.Transform = null;
            _bearings.Transform = null;

            if (_virtualBalcony.Position.Geometry.GeometryCase == "Case4")
            {
                Transform3DGroup group = new Transform3DGroup();

                TranslateTransform3D translate = new TranslateTransform3D();
                // Example: an element depth of 0.3 gives an X shift of 0.75. One Transform3DGroup
                // is shared by the slab and the pillars, so they move together.
                translate.OffsetX = 0.6 + Graphic3DManager.GetHITElementDepth()/2;
                group.Children.Add(translate);

                _geometryModel.Transform = group;
                _bearings.Transform = group;
            }

        }

        #endregion

        protected internal override bool TestHit(RayMeshGeometry3DHitTestResult result)
        {
            // Because && binds tighter than ?:, the comparison runs only when result and
            // _balconyMesh are both non-null. A hit counts when the hit mesh has the same
            // Positions as the balcony mesh.
            return result != null && _balconyMesh != null ? result.MeshHit.Positions == _balconyMesh.Geometry.Positions : false;
        }

        protected internal override ToolTipInfo GetToolTipInfo()
        {
            // X is labelled width, Z length and Y height, each rounded to one decimal; for example
            // 2.46 shows as "2.5 m".
            return new ToolTipInfo()
            {
                Entries = 
					{
						new ToolTipEntry { Name = HIT.Graphics3D.Properties.Resources.Width, Value = string.Format("{0:0.0} m", _virtualBalcony.X) },
						new ToolTipEntry { Name = HIT.Graphics3D.Properties.Resources.Length, Value = string.Format("{0:0.0} m", _virtualBalcony.Z) },
						new ToolTipEntry { Name = HIT.Graphics3D.Properties.Resources.Height, Value = string.Format("{0:0.0} m", _virtualBalcony.Y) }
					}
            };

        }

        /// <summary>
        /// Runs after each mesh triangulation, so the pillars and the Case4 offset always match the
        /// latest mesh.
        /// </summary>
        private void _balconyMesh_Triangulated(object sender, EventArgs e)
        {
            this.SetBearings();
            this.TransformPosition();
        }

    }
}
