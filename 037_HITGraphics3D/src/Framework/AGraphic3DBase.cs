using System.Windows;
using System.Windows.Media.Media3D;
using SellaVia.Measurement;

namespace HIT.Graphics3D
{
    /// <summary>
    /// A 3D part put together from meshes: Content is the model group the scene takes in. Its
    /// transform moves by Center, then by Transformation, then turns about X, Y and Z (each
    /// about its own centre), so a turn acts on the placed part, as in VisualElementBase.
    /// Angles are in degrees and turn clockwise seen from the positive end of the axis: a
    /// quarter turn about X takes +Z to +Y, so a bar placed at z = h/2 - y ends at that height.
    /// </summary>
    internal abstract class AGraphic3DBase : DependencyObject
    {
        private readonly Model3DGroup m_content = new Model3DGroup();
        private readonly AxisAngleRotation3D m_angleX = new AxisAngleRotation3D(new Vector3D(1, 0, 0), 0);
        private readonly AxisAngleRotation3D m_angleY = new AxisAngleRotation3D(new Vector3D(0, 1, 0), 0);
        private readonly AxisAngleRotation3D m_angleZ = new AxisAngleRotation3D(new Vector3D(0, 0, 1), 0);
        private readonly RotateTransform3D m_rotationX;
        private readonly RotateTransform3D m_rotationY;
        private readonly RotateTransform3D m_rotationZ;

        protected AGraphic3DBase() : this(false)
        {
        }

        /// <param name="turnInPlace">true: the turns act before the moves, so the part turns about its own origin.</param>
        protected AGraphic3DBase(bool turnInPlace)
        {
            Center = new TranslateTransform3D();
            Transformation = new TranslateTransform3D();
            m_rotationX = new RotateTransform3D(m_angleX);
            m_rotationY = new RotateTransform3D(m_angleY);
            m_rotationZ = new RotateTransform3D(m_angleZ);
            var transform = new Transform3DGroup();
            Transform3D[] moves = { Center, Transformation };
            Transform3D[] turns = { m_rotationX, m_rotationY, m_rotationZ };
            foreach (var t in turnInPlace ? turns : moves) transform.Children.Add(t);
            foreach (var t in turnInPlace ? moves : turns) transform.Children.Add(t);
            m_content.Transform = transform;
        }

        public Model3DGroup Content
        {
            get { return m_content; }
        }

        public TranslateTransform3D Center { get; private set; }

        public TranslateTransform3D Transformation { get; private set; }

        /// <summary>Coordinates are in metres, like the meshes (MeshGeneratorBase.LinearUnit).</summary>
        protected MeasurementUnit<Linear> LinearUnit
        {
            get { return Linear.m; }
        }

        public void rotateX(double angle)
        {
            m_angleX.Angle = -angle;
        }

        public void rotateY(double angle)
        {
            m_angleY.Angle = -angle;
        }

        public void rotateZ(double angle)
        {
            m_angleZ.Angle = -angle;
        }

        public void rotateY(Point3D center, double angle)
        {
            SetCenter(m_rotationY, center);
            m_angleY.Angle = -angle;
        }

        public void rotateZ(Point3D center, double angle)
        {
            SetCenter(m_rotationZ, center);
            m_angleZ.Angle = -angle;
        }

        public void centerRotationZ(Point3D center)
        {
            SetCenter(m_rotationZ, center);
        }

        protected void Add(AGraphic3DBase part)
        {
            m_content.Children.Add(part.Content);
        }

        protected void Remove(AGraphic3DBase part)
        {
            m_content.Children.Remove(part.Content);
        }

        /// <summary>The change callback of the registered properties: passes the change on to the part.</summary>
        protected static void OnPropertyChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            ((AGraphic3DBase)obj).OnPropertyChanged(args);
        }

        protected new virtual void OnPropertyChanged(DependencyPropertyChangedEventArgs args)
        {
        }

        private static void SetCenter(RotateTransform3D rotation, Point3D center)
        {
            rotation.CenterX = center.X;
            rotation.CenterY = center.Y;
            rotation.CenterZ = center.Z;
        }
    }
}
