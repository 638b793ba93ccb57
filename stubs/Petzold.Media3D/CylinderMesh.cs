// Stand-in for the third-party library Petzold.Media3D: CylinderMesh builds a closed cylinder
// standing on the origin along +Y (Length high, Radius wide, Slices sides) into one
// MeshGeometry3D, which it rebuilds in place whenever a value changes, so a GeometryModel3D that
// holds Geometry follows the changes.
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Media3D;

namespace Petzold.Media3D
{
    public class CylinderMesh : Animatable
    {
        public static readonly DependencyProperty LengthProperty =
            DependencyProperty.Register("Length", typeof(double), typeof(CylinderMesh), new PropertyMetadata(1.0, Changed));

        public static readonly DependencyProperty RadiusProperty =
            DependencyProperty.Register("Radius", typeof(double), typeof(CylinderMesh), new PropertyMetadata(1.0, Changed));

        public static readonly DependencyProperty SlicesProperty =
            DependencyProperty.Register("Slices", typeof(int), typeof(CylinderMesh), new PropertyMetadata(32, Changed));

        private static readonly DependencyPropertyKey GeometryKey =
            DependencyProperty.RegisterReadOnly("Geometry", typeof(MeshGeometry3D), typeof(CylinderMesh), new PropertyMetadata(null));

        public static readonly DependencyProperty GeometryProperty = GeometryKey.DependencyProperty;

        public CylinderMesh()
        {
            SetValue(GeometryKey, new MeshGeometry3D());
            Build();
        }

        public double Length
        {
            get { return (double)GetValue(LengthProperty); }
            set { SetValue(LengthProperty, value); }
        }

        public double Radius
        {
            get { return (double)GetValue(RadiusProperty); }
            set { SetValue(RadiusProperty, value); }
        }

        public int Slices
        {
            get { return (int)GetValue(SlicesProperty); }
            set { SetValue(SlicesProperty, value); }
        }

        public MeshGeometry3D Geometry
        {
            get { return (MeshGeometry3D)GetValue(GeometryProperty); }
        }

        protected override Freezable CreateInstanceCore()
        {
            return new CylinderMesh();
        }

        private static void Changed(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            ((CylinderMesh)obj).Build();
        }

        // The side: two vertices (bottom, top) per slice edge with outward normals; each cap: a
        // centre vertex and a ring with normals along -Y (bottom) or +Y (top).
        private void Build()
        {
            var mesh = Geometry;
            if (mesh == null)
            {
                return;
            }
            var positions = new Point3DCollection();
            var normals = new Vector3DCollection();
            var indices = new Int32Collection();
            int slices = Math.Max(Slices, 3);
            double length = Length, radius = Radius;

            for (int i = 0; i <= slices; i++)
            {
                double angle = 2 * Math.PI * i / slices;
                var normal = new Vector3D(Math.Sin(angle), 0, Math.Cos(angle));
                positions.Add(new Point3D(radius * normal.X, 0, radius * normal.Z));
                positions.Add(new Point3D(radius * normal.X, length, radius * normal.Z));
                normals.Add(normal);
                normals.Add(normal);
                if (i < slices)
                {
                    int b = 2 * i;
                    indices.Add(b); indices.Add(b + 2); indices.Add(b + 1);
                    indices.Add(b + 1); indices.Add(b + 2); indices.Add(b + 3);
                }
            }

            foreach (double y in new[] { 0.0, length })
            {
                bool top = y > 0;
                var normal = new Vector3D(0, top ? 1 : -1, 0);
                int centre = positions.Count;
                positions.Add(new Point3D(0, y, 0));
                normals.Add(normal);
                for (int i = 0; i <= slices; i++)
                {
                    double angle = 2 * Math.PI * i / slices;
                    positions.Add(new Point3D(radius * Math.Sin(angle), y, radius * Math.Cos(angle)));
                    normals.Add(normal);
                    if (i < slices)
                    {
                        indices.Add(centre);
                        indices.Add(top ? centre + 1 + i : centre + 2 + i);
                        indices.Add(top ? centre + 2 + i : centre + 1 + i);
                    }
                }
            }

            mesh.Positions = positions;
            mesh.Normals = normals;
            mesh.TriangleIndices = indices;
        }
    }
}
