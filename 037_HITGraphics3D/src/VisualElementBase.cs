/*
 * Base for visual 3D elements. It holds a Model3DGroup as content, transformed by a centre
 * translation followed by rotations about X, Y and Z. Subclasses add their models to Model and
 * implement Refresh. Center and Rotate drive the transforms, and the Transparency property
 * rewrites the alpha of every material in the model tree. Hit testing and tool tips default to no
 * hit and no tool tip.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract;

namespace HIT.Graphics3D
{
    public abstract class VisualElementBase : ModelVisual3D
    {
        public static readonly DependencyProperty TransparencyProperty =
          DependencyProperty.Register("Transparency", typeof(Int32), typeof(VisualElementBase),
          new PropertyMetadata(0, PropertyChanged));

        public abstract void Refresh();

        private Model3DGroup _model = new Model3DGroup();
        protected Transform3DGroup _transformGroup = new Transform3DGroup();
        protected TranslateTransform3D _centerTransform = new TranslateTransform3D();
        protected RotateTransform3D _rotationTransformX = new RotateTransform3D();
        protected RotateTransform3D _rotationTransformY = new RotateTransform3D();
        protected RotateTransform3D _rotationTransformZ = new RotateTransform3D();

        public VisualElementBase()
          : base()
        {
            // The order matters: WPF applies a Transform3DGroup's children in sequence, so the
            // model is first moved by Center and then rotated about X, then Y, then Z.
            _transformGroup.Children.Add(_centerTransform);
            _transformGroup.Children.Add(_rotationTransformX);
            _transformGroup.Children.Add(_rotationTransformY);
            _transformGroup.Children.Add(_rotationTransformZ);

            _model.Transform = _transformGroup;

            // Only the model group carries the transform instance, so centre and
            // rotation changes apply once.
            this.Transform = Transform3D.Identity;
            this.Content  = _model;
        }

        protected Model3DGroup Model
        {
            get { return _model; }
        }

        public Int32 Transparency
        {
            get { return (Int32)GetValue(TransparencyProperty); }
            set { this.SetValue(TransparencyProperty, value); }
        }

        public TranslateTransform3D Center
        {
            get
            {
                return _centerTransform;
            }
        }

        private static void PropertyChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            (obj as VisualElementBase).PropertyChanged(args);
        }

        private void PropertyChanged(DependencyPropertyChangedEventArgs args)
        {
            // Matched by name; no other property is handled here.
            if (args.Property.Name.Contains("Transparency"))
            {
                // Transparency is a percentage turned into alpha: 0 gives 255, 100 gives 0 and 40
                // gives 153. Values outside 0 to 100 put the product outside byte range before the
                // cast.
                Byte alfa = (byte)( 255 - 2.55 * this.Transparency);
                SetTransparency(_model, alfa);
                return;
            }
        }

        /// <summary>
        /// Walks nested groups recursively and gives each GeometryModel3D a new DiffuseMaterial and
        /// BackMaterial with the same RGB and the given alpha. Both materials must be
        /// DiffuseMaterial with a SolidColorBrush; otherwise the as-casts yield null and reading
        /// Color throws.
        /// </summary>
        private void SetTransparency(Model3DGroup model, Byte alfa)
        {
            if (model == null)
                return;

            int size = model.Children.Count;

            for (int i = 0; i < size; i++)
            {
                Model3D child = model.Children[i];

                if (child is Model3DGroup)
                {
                    SetTransparency((child as Model3DGroup), alfa);
                }
                else if (child is GeometryModel3D)
                {
                    GeometryModel3D model3D = child as GeometryModel3D;

                    Color color1 = ((model3D.BackMaterial as DiffuseMaterial).Brush as SolidColorBrush).Color;

                    model3D.BackMaterial = new DiffuseMaterial(new SolidColorBrush(Color.FromArgb(alfa, color1.R, color1.G, color1.B)));

                    Color color = ((model3D.Material as DiffuseMaterial).Brush as SolidColorBrush).Color;

                    model3D.Material = new DiffuseMaterial(new SolidColorBrush(Color.FromArgb(alfa, color.R, color.G, color.B)));

                }
            }
        }

        public virtual void Rotate(double x, double y, double z)
        {
            // Rotates about the current Center offset. Because the translation is applied first,
            // that point is where the model's origin ends up, so the element turns in place about
            // its own origin. AxisAngleRotation3D takes the angles in degrees.
            this.Rotate(new Vector3D(this.Center.OffsetX, this.Center.OffsetY, this.Center.OffsetZ), x, y, z);
        }

        public void Rotate(Vector3D center, double x, double y, double z)
        {
            _rotationTransformX.CenterX = center.X;
            _rotationTransformX.CenterY = center.Y;
            _rotationTransformX.CenterZ = center.Z;
            _rotationTransformY.CenterX = center.X;
            _rotationTransformY.CenterY = center.Y;
            _rotationTransformY.CenterZ = center.Z;
            _rotationTransformZ.CenterX = center.X;
            _rotationTransformZ.CenterY = center.Y;
            _rotationTransformZ.CenterZ = center.Z;
            _rotationTransformX.Rotation = new AxisAngleRotation3D(new Vector3D(1, 0, 0), x);
            _rotationTransformY.Rotation = new AxisAngleRotation3D(new Vector3D(0, 1, 0), y);
            _rotationTransformZ.Rotation = new AxisAngleRotation3D(new Vector3D(0, 0, 1), z);
        }


        /// <summary>
        /// Get tool tip info for the latest mouse over element.
        /// </summary>
        /// <returns>The tool tip info object for the latest mouse over element.</returns>
        protected internal virtual ToolTipInfo GetToolTipInfo()
        {
            // Base elements offer no tool tip; subclasses override this to describe themselves.
            return null;
        }


        protected internal virtual bool TestHit(RayMeshGeometry3DHitTestResult result)
        {
            // Base elements are never hit; subclasses decide whether a ray result belongs to their
            // own mesh.
            return false;
        }
    }
}
