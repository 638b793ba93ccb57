// Stands in for the members of the third-party library 3DTools (namespace _3DTools) that
// Controls/View3D uses; the XAML names it without an assembly, so it is compiled into this part.
// Trackport3D is a plain Viewport3D with lights and a camera; a Trackball turns the scene with
// the left mouse button and zooms with the wheel.
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace _3DTools
{
    public enum ViewMode
    {
        Perspective,
        Orthographic
    }

    /// <summary>The colour in which edges are to be drawn.</summary>
    public class WireFrame
    {
        public Color Color { get; set; }
    }

    public class Trackport3D : UserControl
    {
        private readonly Border m_border = new Border { Background = Brushes.White };
        private readonly Model3DGroup m_models = new Model3DGroup();
        private readonly Model3DGroup m_scene = new Model3DGroup();
        private readonly Trackball m_trackball;
        private ViewMode m_viewMode = ViewMode.Perspective;

        public Trackport3D()
        {
            Viewport3D = new Viewport3D();
            m_scene.Children.Add(new AmbientLight(Color.FromRgb(0x60, 0x60, 0x60)));
            m_scene.Children.Add(new DirectionalLight(Colors.White, new Vector3D(-1, -1, -1)));
            m_scene.Children.Add(m_models);
            Viewport3D.Children.Add(new ModelVisual3D { Content = m_scene });
            m_border.Child = Viewport3D;
            Content = m_border;
            WireFrame = new WireFrame();
            m_trackball = new Trackball(m_border, m_models);
            m_trackball.Changed += (s, e) => UpdateCamera();
            UpdateCamera();
        }

        public Viewport3D Viewport3D { get; private set; }

        public WireFrame WireFrame { get; private set; }

        public Brush BackgroundColor
        {
            get { return m_border.Background; }
            set { m_border.Background = value; }
        }

        public ViewMode ViewMode
        {
            get { return m_viewMode; }
            set
            {
                m_viewMode = value;
                UpdateCamera();
            }
        }

        public void Add(Model3D model)
        {
            m_models.Children.Add(model);
            UpdateCamera();
        }

        public void Remove(Model3D model)
        {
            m_models.Children.Remove(model);
        }

        public void SetViewPosition(Trackball.View view)
        {
            m_trackball.SetView(view);
        }

        // The camera looks at the centre of the models from the front, at a distance that
        // shows them whole (times the trackball's zoom).
        private void UpdateCamera()
        {
            Rect3D bounds = m_models.Bounds;
            Point3D centre = bounds.IsEmpty ? new Point3D() : new Point3D(bounds.X + bounds.SizeX / 2, bounds.Y + bounds.SizeY / 2, bounds.Z + bounds.SizeZ / 2);
            double size = bounds.IsEmpty ? 1 : Math.Max(new Vector3D(bounds.SizeX, bounds.SizeY, bounds.SizeZ).Length, 0.1);
            double distance = 1.5 * size * m_trackball.Zoom;
            var position = centre + new Vector3D(0, 0, distance);
            var direction = new Vector3D(0, 0, -1);
            var up = new Vector3D(0, 1, 0);
            m_trackball.Centre = centre;
            Viewport3D.Camera = m_viewMode == ViewMode.Perspective
                ? (Camera)new PerspectiveCamera(position, direction, up, 45) { NearPlaneDistance = size / 100, FarPlaneDistance = distance + 2 * size }
                : new OrthographicCamera(position, direction, up, size * m_trackball.Zoom) { NearPlaneDistance = size / 100, FarPlaneDistance = distance + 2 * size };
        }
    }

    /// <summary>
    /// Turns a model group about its centre while the left mouse button drags over the element
    /// (a horizontal drag turns about Y, a vertical one about X) and zooms with the wheel.
    /// </summary>
    public class Trackball
    {
        public enum View
        {
            Default
        }

        private readonly FrameworkElement m_element;
        private readonly AxisAngleRotation3D m_rotation = new AxisAngleRotation3D();
        private readonly RotateTransform3D m_transform;
        private Point m_lastPosition;
        private bool m_dragging;

        public Trackball(FrameworkElement element, Model3D model)
        {
            m_element = element;
            m_transform = new RotateTransform3D(m_rotation);
            model.Transform = m_transform;
            Zoom = 1;
            element.MouseLeftButtonDown += (s, e) => { m_dragging = true; m_lastPosition = e.GetPosition(element); element.CaptureMouse(); };
            element.MouseLeftButtonUp += (s, e) => { m_dragging = false; element.ReleaseMouseCapture(); };
            element.MouseMove += OnMouseMove;
            element.MouseWheel += (s, e) => { Zoom *= e.Delta > 0 ? 0.9 : 1 / 0.9; Changed?.Invoke(this, EventArgs.Empty); };
        }

        public event EventHandler Changed;

        /// <summary>Camera distance as a factor of the distance that shows the models whole.</summary>
        public double Zoom { get; private set; }

        /// <summary>The point the models turn about.</summary>
        public Point3D Centre
        {
            set
            {
                m_transform.CenterX = value.X;
                m_transform.CenterY = value.Y;
                m_transform.CenterZ = value.Z;
            }
        }

        /// <summary>Default: seen from the front, turned 30° about Y and tilted 20° about X.</summary>
        public void SetView(View view)
        {
            var q = new Quaternion(new Vector3D(1, 0, 0), 20) * new Quaternion(new Vector3D(0, 1, 0), -30);
            m_rotation.Axis = q.Axis;
            m_rotation.Angle = q.Angle;
            Zoom = 1;
            Changed?.Invoke(this, EventArgs.Empty);
        }

        private void OnMouseMove(object sender, MouseEventArgs e)
        {
            if (!m_dragging)
            {
                return;
            }
            Point position = e.GetPosition(m_element);
            Vector delta = position - m_lastPosition;
            m_lastPosition = position;
            double scale = 180 / Math.Max(Math.Min(m_element.ActualWidth, m_element.ActualHeight), 1);
            var q = new Quaternion(m_rotation.Axis, m_rotation.Angle);
            if (delta.X != 0) q = new Quaternion(new Vector3D(0, 1, 0), delta.X * scale) * q;
            if (delta.Y != 0) q = new Quaternion(new Vector3D(1, 0, 0), delta.Y * scale) * q;
            m_rotation.Axis = q.IsIdentity ? new Vector3D(0, 1, 0) : q.Axis;
            m_rotation.Angle = q.IsIdentity ? 0 : q.Angle;
        }
    }
}
