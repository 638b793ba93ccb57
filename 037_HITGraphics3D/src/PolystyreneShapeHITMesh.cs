/*
 * Builds the triangle mesh of a plain rectangular block from the Size dependency property.
 * Triangulate clears the output collections and places eight corners spanning x = 0 to Size.X,
 * with Y and Z centred on the axes. It then emits six faces through the base class's
 * createRectangle. The wing-bearing subclass reuses Size and this corner layout but replaces the
 * two z faces.
 */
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
    class PolystyreneShapeHITMesh : MeshGeneratorBase
    {
        /// <summary>
        /// 板块的尺寸
        /// </summary>
        public static readonly DependencyProperty SizeProperty = AHITObject.Register<Size3D, PolystyreneShapeHITMesh>(
            "Size",
            default(Size3D),
            PropertyChanged);
        /// <summary>
        /// 获取或设置板块的尺寸
        /// </summary>
        public Size3D Size
        {
            [DebuggerStepThrough]
            get { return (Size3D)GetValue(SizeProperty); }
            [DebuggerStepThrough]
            set { SetValue(SizeProperty, value); }
        }

        /// <summary>
        /// 创建实例化
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            // Subclasses override this to return their own type.
            return new PolystyreneShapeHITMesh();
        }

        /// <summary>
        /// 绘图算法
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Clearing first makes each call a full rebuild.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();
            var size = Size;
            // Size3D.IsEmpty is true only for Size3D.Empty. The default (0,0,0) size still passes
            // and yields six zero-area faces; only an explicitly empty size leaves the mesh empty.
            if (!size.IsEmpty)
            {
                Point3D p000 = new Point3D(0, -size.Y / 2, size.Z / 2);
                Point3D p100 = new Point3D(size.X, -size.Y / 2, size.Z / 2);
                Point3D p101 = new Point3D(size.X, size.Y / 2, size.Z / 2);
                Point3D p001 = new Point3D(0, size.Y / 2, size.Z / 2);
                Point3D p010 = new Point3D(0, -size.Y / 2, -size.Z / 2);
                Point3D p110 = new Point3D(size.X, -size.Y / 2, -size.Z / 2);
                Point3D p111 = new Point3D(size.X, size.Y / 2, -size.Z / 2);
                Point3D p011 = new Point3D(0, size.Y / 2, -size.Z / 2);
                // Face order: z = +Z/2, y = -Y/2, z = -Z/2, y = +Y/2, x = 0, x = X. All pass true,
                // so any difference in facing comes only from the corner order.
                createRectangle(p000, p100, p101, p001, true, vertices, normals, indices, textures);
                createRectangle(p000, p100, p110, p010, true, vertices, normals, indices, textures);
                createRectangle(p010, p110, p111, p011, true, vertices, normals, indices, textures);
                createRectangle(p001, p101, p111, p011, true, vertices, normals, indices, textures);
                createRectangle(p010, p000, p001, p011, true, vertices, normals, indices, textures);
                createRectangle(p100, p110, p111, p101, true, vertices, normals, indices, textures);
            }
        }

    }
}
