using System.Linq;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract;
using HIT.Contract.Sc;

namespace HIT.Graphics3D
{
    /// <summary>
    /// The SC half of VisualHITElement: the parts of an SC element (IScGraphicElement) are placed
    /// at their StartPosition, which 021 gives in mm in the element's own frame: X along the
    /// element, Y across the insulation (the bars' axis), Z up from the bottom face.
    /// </summary>
    internal partial class VisualHITElement
    {
        // The meshes' own axes in the SC frame: bars and anchors run along their Y, which is the
        // SC Y already; rings and the plate lie in their XY plane with the thickness along Z,
        // which turns to the SC Y; the shear and stirrup bars are drawn in their XY plane, which
        // turns to the SC Y/Z plane.
        private static readonly Matrix3D RingAxes = new Matrix3D(1, 0, 0, 0, 0, 0, 1, 0, 0, -1, 0, 0, 0, 0, 0, 1);
        private static readonly Matrix3D BarPlaneAxes = new Matrix3D(0, 1, 0, 0, 0, 0, 1, 0, 1, 0, 0, 0, 0, 0, 0, 1);

        /// <summary>
        /// Create model for an SC element
        /// </summary>
        private void CreateScElement(IGraphicElement graphicElement, DiffuseMaterial material)
        {
            var partMaterial = new DiffuseMaterial(new SolidColorBrush(Colors.LightGray));

            foreach (var plate in graphicElement.Items.OfType<ISCTaperedHolePlate>())
            {
                var mesh = new TaperedHolePlateMesh { Values = plate };
                AddScPart(new MeshWrapper3D<TaperedHolePlateMesh>(mesh, new DiffuseMaterial(new SolidColorBrush(Colors.Gray))).Content, plate.StartPosition, RingAxes);
            }

            foreach (var anchor in graphicElement.Items.OfType<IScPressureAnchor>())
            {
                AddScPart(new MeshWrapper3D<PressureAnchorMesh>(new PressureAnchorMesh(anchor), partMaterial).Content, anchor.StartPosition, Matrix3D.Identity);
                AddScNut(anchor.Nut, partMaterial);
                AddScDisc(anchor.Disc, partMaterial);
            }

            foreach (var bar in graphicElement.Items.OfType<IScPressureBar>())
            {
                AddScPart(new TensionBarSc3D(bar).Content, bar.StartPosition, Matrix3D.Identity);
                AddScNut(bar.Nut, partMaterial);
                AddScDisc(bar.Disc, partMaterial);
            }

            foreach (var bar in graphicElement.Items.OfType<IScTensionBar>())
            {
                AddScPart(new TensionBarSc3D(bar).Content, bar.StartPosition, Matrix3D.Identity);
                AddScNut(bar.Nut1, partMaterial);
                AddScDisc(bar.Disc1, partMaterial);
                AddScNut(bar.Nut2, partMaterial);
            }

            foreach (var bar in graphicElement.Items.OfType<IScShearReinforcementBar>())
            {
                AddScPart(new ShearBarSc3D(bar).Content, bar.StartPosition, BarPlaneAxes);
            }

            foreach (var bar in graphicElement.Items.OfType<IScStirrupBar>())
            {
                AddScPart(new StirrupBarSc3D(bar).Content, bar.StartPosition, BarPlaneAxes);
            }
        }

        private void AddScNut(IScNut nut, Material material)
        {
            if (nut != null)
            {
                AddScPart(new MeshWrapper3D<NutMesh>(new NutMesh { Values = nut }, material).Content, nut.StartPosition, RingAxes);
            }
        }

        private void AddScDisc(IScDisc disc, Material material)
        {
            if (disc != null)
            {
                AddScPart(new MeshWrapper3D<DiscMesh>(new DiscMesh { Values = disc }, material).Content, disc.StartPosition, RingAxes);
            }
        }

        /// <summary>
        /// Turns the part's axes into the SC frame, moves it to its start position (mm to m) and
        /// turns the SC frame into this element's frame (x along, y up from the centre, z across).
        /// </summary>
        private void AddScPart(Model3D content, IScComponentPosition position, Matrix3D axes)
        {
            var matrix = axes;
            if (position != null)
            {
                matrix.Translate(new Vector3D(position.X / 1000d, position.Y / 1000d, position.Z / 1000d));
            }
            matrix.Append(new Matrix3D(1, 0, 0, 0, 0, 0, -1, 0, 0, 1, 0, 0, 0, -_virtualHitElement.Y / 2, 0, 1));

            var part = new Model3DGroup { Transform = new MatrixTransform3D(matrix) };
            part.Children.Add(content);
            Model.Children.Add(part);
        }
    }
}
