/*
 * Builds the triangle mesh of a rectangular plate whose top and bottom faces each carry two wings
 * running along the X edges. Triangulate lays out the same eight box corners as the base class and
 * draws the two end faces and the two side faces directly. It then calls createWing once for each
 * X edge of the top (z = +Z/2) and bottom (z = -Z/2) faces. Each call returns, through its out
 * parameters, the two points where that wing meets the face, and one rectangle per face spans
 * between the inner points of the opposite wings. Wing sizes come from the Wing and
 * ExtendingWingHeight dependency properties.
 */
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using SellaVia.Math;
using SellaVia.Log;
using SellaVia.Services;
using SellaVia.Measurement;
using SellaVia.Data;
using HIT.Contract;
using HIT.Data.Graphic;
using HIT.Data.Graphic.Sc;
using System.Diagnostics;
using FentaVan.Extensions;

namespace HIT.Graphics3D
{
    /// <summary>
    /// PS板面模型——HIT-Ⅱ型
    /// </summary>
    class PolystyreneShapeHIT2Mesh : PolystyreneShapeHITMesh
    {
        /// <summary>
        /// 翼的尺寸
        /// </summary>
        public static readonly DependencyProperty WingProperty = AHITObject.Register<Vector3D, PolystyreneShapeHIT2Mesh>(
            "Wing",
            new Vector3D(0, 13.5 / 1000, 13.5 / 1000),
            PropertyChanged);
        /// <summary>
        /// 获取或设置翼的尺寸
        /// </summary>
        public Vector3D Wing
        {
            // Wing's components are used separately: X shortens the wing at each end, Y sets how
            // far it reaches in from the side edge, and Z sets how far it stands out from the
            // face. Each is multiplied by the matching component of the normalized direction
            // passed to createWing.
            [DebuggerStepThrough]
            get { return (Vector3D)GetValue(WingProperty); }
            [DebuggerStepThrough]
            set { SetValue(WingProperty, value); }
        }

        /// <summary>
        /// 翼伸出PlorFram的长度
        /// </summary>
        public static readonly DependencyProperty ExtendingWingHeightProperty = AHITObject.Register<double, PolystyreneShapeHIT2Mesh>(
            "ExtendingWingHeight",
            0.5/1000,
            PropertyChanged);
        /// <summary>
        /// 获取或设置翼伸出PlorFram的长度
        /// </summary>
        public double ExtendingWingHeight
        {
            // ExtendingWingHeight (default 0.5/1000) moves the wing's upper edge and inner foot
            // back toward the side edge in Y, giving the wing a flat top of that width; it is also
            // scaled by the direction's Y component.
            [DebuggerStepThrough]
            get { return (double)GetValue(ExtendingWingHeightProperty); }
            [DebuggerStepThrough]
            set { SetValue(ExtendingWingHeightProperty, value); }
        }


        /// <summary>
        /// 创建实例化
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            // Returning the derived type lets Freezable copies keep the wing properties.
            return new PolystyreneShapeHIT2Mesh();
        }

        /// <summary>
        /// 绘图算法
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Clearing first means each call rebuilds the whole mesh instead of appending to the
            // previous one.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();
            // Properties are read into locals once, so every face of this rebuild uses the same
            // values.
            var size = Size;
            var wing = Wing;
            var extendingWingHeight = ExtendingWingHeight;
            if (!size.IsEmpty)
            {
                // Corner names: the first digit picks x = 0 or X, the middle digit z = +Z/2 (0) or
                // -Z/2 (1), and the last digit y = -Y/2 (0) or +Y/2 (1); the plate starts at x = 0
                // and is centred on Y and Z.
                Point3D p000 = new Point3D(0, -size.Y / 2, size.Z / 2);
                Point3D p100 = new Point3D(size.X, -size.Y / 2, size.Z / 2);
                Point3D p101 = new Point3D(size.X, size.Y / 2, size.Z / 2);
                Point3D p001 = new Point3D(0, size.Y / 2, size.Z / 2);
                Point3D p010 = new Point3D(0, -size.Y / 2, -size.Z / 2);
                Point3D p110 = new Point3D(size.X, -size.Y / 2, -size.Z / 2);
                Point3D p111 = new Point3D(size.X, size.Y / 2, -size.Z / 2);
                Point3D p011 = new Point3D(0, size.Y / 2, -size.Z / 2);
                // Only the end faces (x = 0, x = X) and the side faces (y = -Y/2, y = +Y/2) are
                // drawn whole; each z face is made of two wings and a middle strip.
                createRectangle(p010, p000, p001, p011, true, vertices, normals, indices, textures);
                createRectangle(p100, p110, p111, p101, true, vertices, normals, indices, textures);
                createRectangle(p000, p100, p110, p010, true, vertices, normals, indices, textures);
                createRectangle(p001, p101, p111, p011, true, vertices, normals, indices, textures);
                Point3D p00h, p10h;
                // Direction signs steer the wing: Y points from the edge toward the plate centre,
                // and Z points out of the face. With the default Wing, (1,1,1) normalizes to about
                // (0.577, 0.577, 0.577), so this wing reaches 0.0135 × 0.577 ≈ 0.0078 inward and
                // stands 0.0078 above z = +Z/2.
                createWing(p000, p100, wing, extendingWingHeight, new Vector3D(1, 1, 1), vertices, normals, indices, textures, out p00h, out p10h);
                Point3D p01h, p11h;
                createWing(p001, p101, wing, extendingWingHeight, new Vector3D(1, -1, 1), vertices, normals, indices, textures, out p01h, out p11h);
                // The strip between the two wings' inner points closes the rest of the top face,
                // so wings and strip together stand in for a full z = +Z/2 rectangle.
                createRectangle(p00h, p10h, p11h, p01h, true, vertices, normals, indices, textures);
                // p00h and p10h are overwritten here; the top face is already built, so the bottom
                // wings can reuse these locals.
                createWing(p010, p110, wing, extendingWingHeight, new Vector3D(1, 1, -1), vertices, normals, indices, textures, out p00h, out p10h);
                createWing(p011, p111, wing, extendingWingHeight, new Vector3D(1, -1, -1), vertices, normals, indices, textures, out p01h, out p11h);
                createRectangle(p00h, p10h, p11h, p01h, true, vertices, normals, indices, textures);
            }
        }

        /// <summary>
        /// 在Vertical的板上创建一个翼
        /// </summary>
        private void createWing(Point3D p1, Point3D p2, Vector3D wingSize, double wingHeight, Vector3D direction, 
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures, out Point3D h1, out Point3D h2)
        {
            // Normalizing changes magnitudes as well as signs: for (1, ±1, ±1) each component
            // becomes ±1/√3, so every wing offset is scaled by about 0.577.
            direction.Normalize();
            // _p1 and _p2 are the wing's outer top corners. They move inward along the edge from
            // each end by the X offset, toward the plate centre by the Y offset, and out of the
            // face by the Z offset.
            Point3D _p1 = p1 + new Vector3D(direction.X, 0, 0) * wingSize.X + new Vector3D(0, direction.Y, 0) * wingSize.Y 
                + new Vector3D(0, 0, direction.Z) * wingSize.Z;
            Point3D _p2 = p2 + new Vector3D(-direction.X, 0, 0) * wingSize.X + new Vector3D(0, direction.Y, 0) * wingSize.Y 
                + new Vector3D(0, 0, direction.Z) * wingSize.Z;
            // These points step back toward the side edge by wingHeight in Y, keeping the same
            // height as _p1 and _p2.
            Point3D _p1_ = _p1 - new Vector3D(0, direction.Y, 0) * wingHeight;
            Point3D _p2_ = _p2 - new Vector3D(0, direction.Y, 0) * wingHeight;
            // h1 and h2 lie on the face plane at the wing's inner reach and take no X offset;
            // Triangulate uses them to join the opposite wings with one rectangle.
            h1 = p1 + new Vector3D(0, direction.Y, 0) * wingSize.Y;
            h2 = p2 + new Vector3D(0, direction.Y, 0) * wingSize.Y;
            Point3D h1_ = h1 - new Vector3D(0, direction.Y, 0) * wingHeight;
            Point3D h2_ = h2 - new Vector3D(0, direction.Y, 0) * wingHeight;
            // Each end is closed by a quad plus a triangle tracing the profile p1, _p1_, _p1, h1,
            // h1_. Three quads then run along the wing: the slope from the plate edge up to _p1_,
            // the flat top from _p1_ to _p1, and the inner wall from _p1 down to h1.
            createRectangle(h1_, _p1_, _p1, h1, true, vertices, normals, indices, textures);
            createTriangle(p1, _p1_, h1_, true, vertices, normals, indices, textures);
            createRectangle(h2_, _p2_, _p2, h2, true, vertices, normals, indices, textures);
            createTriangle(p2, _p2_, h2_, true, vertices, normals, indices, textures);
            createRectangle(p1, p2, _p2_, _p1_, true, vertices, normals, indices, textures);
            createRectangle(_p1_, _p2_, _p2, _p1, true, vertices, normals, indices, textures);
            createRectangle(_p1, _p2, h2, h1, true, vertices, normals, indices, textures);
        }
    }
}
