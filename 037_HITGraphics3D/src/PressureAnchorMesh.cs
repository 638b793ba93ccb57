/*
 * Builds the mesh of a pressure anchor from an IScPressureAnchor: a round bar on the Y axis rising
 * from y = 0, capped at both ends, with a rectangular head block on top. Triangulate passes every
 * size through Convert with Linear.mm and the mesh's LinearUnit. It draws the bottom cap, the
 * shaft wall and the top cap in 6-degree slices, then builds the head from twelve triangles at the
 * shaft top. The head uses this class's CreateTriangle, which gives every triangle three fresh
 * vertices and one flat normal. The shaft height is Length − HeadDepth, so shaft plus head reach
 * Length in total.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Diagnostics;
using FentaVan.Extensions;
using SellaVia.Math;
using SellaVia.Log;
using SellaVia.Services;
using SellaVia.Measurement;
using SellaVia.Data;
using HIT.Contract;
using HIT.Data.Graphic;
using HIT.Data.Graphic.Sc;
using HIT.Contract.Sc;

namespace HIT.Graphics3D
{
    class PressureAnchorMesh : MeshGeneratorBase, IMesh
    {
        /// <summary>
        /// 尺寸换算比例：换算成毫米
        /// </summary>
        protected const double SCALE = 1000;
        /// <summary>
        /// 在Z-X平面上的分片数量，以角度计量
        /// </summary>
        protected const int nRad = 96;

        // 计算等距分布点的轮廓线
        private List<PointD> contourHead = new List<PointD>();
        private List<PointD> contourShaft = new List<PointD>();

        /// <summary>
        /// A default constructor.
        /// </summary>
        public PressureAnchorMesh()
            : base()
        {
        }

        /// <summary>
        /// Creates a mesh for the given pressure anchor.
        /// </summary>
        public PressureAnchorMesh(IScPressureAnchor anchor) : this()
        {
            // The anchor is set through the Values dependency property, the same path as any later
            // assignment to Values.
            Values = anchor;
        }

        #region 尺寸
        /// <summary>
        /// 喷锚支护的尺寸值
        /// </summary>
        public static readonly DependencyProperty ValuesProperty = AHITObject.Register<IScPressureAnchor, PressureAnchorMesh>(
            "Values",
            null,
            PropertyChanged);
        /// <summary>
        /// 获取或设置喷锚支护的尺寸值
        /// </summary>
        public IScPressureAnchor Values
        {
            // Every size Triangulate uses (BarDiameter, Length, HeadDepth, HeadWidth, HeadLength)
            // is read from this object.
            [DebuggerStepThrough]
            get { return (IScPressureAnchor)GetValue(ValuesProperty); }
            [DebuggerStepThrough]
            set { SetValue(ValuesProperty, value); }
        }
        #endregion

        /// <summary>
        /// 创建实例化
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            // The new instance starts with Values at its registered default of null.
            return new PressureAnchorMesh();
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
            // centerY is the base height of the part being drawn: 0 for the shaft, later raised to
            // the shaft top for the head.
            double centerY = 0;
            // rad converts degrees to radians; with n = 6 each loop cuts the circle into 360 / 6 =
            // 60 slices.
            double rad = Math.PI / (180);
            int n = 6;
            //绘制下部圆筒部分圆柱体
            double r0 = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.BarDiameter / 2, Linear.mm, LinearUnit);
            double r = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.Length - Values.HeadDepth, Linear.mm, LinearUnit);
            // A bar with zero or negative diameter gets no bottom cap.
            if ((r0 - 0) > 0)
            {
                for (int i = 0; i < 360; i += n)
                {
                    double x0 = r0 * Math.Cos(rad * i);
                    double z0 = r0 * Math.Sin(rad * i);
                    // Math.Min clamps the slice's far angle at 360, so the last slice ends where
                    // the first began; with n = 6 the last slice runs from 354 to 360 degrees.
                    double x1 = r0 * Math.Cos(rad * Math.Min(i + n, 360));
                    double z1 = r0 * Math.Sin(rad * Math.Min(i + n, 360));
                    double x2 = 0 * Math.Cos(rad * i);
                    double z2 = 0 * Math.Sin(rad * i);
                    double x3 = 0 * Math.Cos(rad * Math.Min(i + n, 360));
                    double z3 = 0 * Math.Sin(rad * Math.Min(i + n, 360));
                    var p00 = new Point3D(x2, centerY, z2);
                    var p10 = new Point3D(x3, centerY, z3);
                    var p11 = new Point3D(x1, centerY, z1);
                    var p01 = new Point3D(x0, centerY, z0);
                    // With an inner radius of zero both inner points coincide, so each slice
                    // collapses to a triangle fan around the axis. The flag is the
                    // opposite of the top cap's, so the bottom cap faces -Y.
                    if (p00 == p10)
                    {
                        createTriangle(p00, p11, p01, false, vertices, normals, indices, textures);
                    }
                    else
                    {
                        createRectangle(p00, p10, p11, p01, false, vertices, normals, indices, textures);
                    }
                }
            }

            // The shaft wall is one quad per slice from centerY to Length − HeadDepth, and unlike
            // the caps it is drawn even when r0 is not positive. Example: Length 100, HeadDepth 10
            // and BarDiameter 16, with LinearUnit in millimetres, give a wall of radius 8 from y =
            // 0 to y = 90.
            for (int i = 0; i < 360; i += n)
            {
                double x0 = r0 * Math.Cos(rad * i);
                double z0 = r0 * Math.Sin(rad * i);
                double x1 = r0 * Math.Cos(rad * Math.Min(i + n, 360));
                double z1 = r0 * Math.Sin(rad * Math.Min(i + n, 360));
                var p00 = new Point3D(x0, centerY, z0);
                var p10 = new Point3D(x1, centerY, z1);
                var p11 = new Point3D(x1, centerY + MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.Length - Values.HeadDepth, Linear.mm, LinearUnit), z1);
                var p01 = new Point3D(x0, centerY + MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.Length - Values.HeadDepth, Linear.mm, LinearUnit), z0);
                createRectangle(p00, p10, p11, p01, true, vertices, normals, indices, textures);
            }

            //绘制上部喷锚部分圆柱体
            centerY += MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.Length - Values.HeadDepth, Linear.mm, LinearUnit);
            r0 = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.BarDiameter / 2, Linear.mm, LinearUnit);
            // An inner radius of 0 makes p00 equal p10 in every slice, so this cap is also drawn
            // as a triangle fan, passing true where the bottom cap passes false.
            r = 0;
            if ((r0 - r) > 0)
            {
                for (int i = 0; i < 360; i += n)
                {
                    double x0 = r0 * Math.Cos(rad * i);
                    double z0 = r0 * Math.Sin(rad * i);
                    double x1 = r0 * Math.Cos(rad * Math.Min(i + n, 360));
                    double z1 = r0 * Math.Sin(rad * Math.Min(i + n, 360));
                    double x2 = r * Math.Cos(rad * i);
                    double z2 = r * Math.Sin(rad * i);
                    double x3 = r * Math.Cos(rad * Math.Min(i + n, 360));
                    double z3 = r * Math.Sin(rad * Math.Min(i + n, 360));
                    var p00 = new Point3D(x2, centerY, z2);
                    var p10 = new Point3D(x3, centerY, z3);
                    var p11 = new Point3D(x1, centerY, z1);
                    var p01 = new Point3D(x0, centerY, z0);
                    if (p00 == p10)
                    {
                        createTriangle(p00, p11, p01, true, vertices, normals, indices, textures);
                    }
                    else
                    {
                        createRectangle(p00, p10, p11, p01, true, vertices, normals, indices, textures);
                    }
                }
            }

            //绘制封头立方体
            double x = 0.0;
            // The head is centred on the Y axis, with x and z at 0; its footprint spans headLength
            // along X and headWidth along Z.
            double y = centerY;
            double z = 0;

            // Head sizes are passed through Convert, so they share the shaft's LinearUnit.
            double headWidth = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.HeadWidth, Linear.mm, LinearUnit);
            double headLength = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.HeadLength, Linear.mm, LinearUnit);
            double headDepth = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(Values.HeadDepth, Linear.mm, LinearUnit);

            // Bottom head corners at y = centerY. p000b and p110b repeat c00b and c11b, so the two
            // triangles split the rectangle along the diagonal from (−L/2, −W/2) to (+L/2, +W/2).
            // Example: HeadLength 40 and HeadWidth 30 give corners at x = ±20 and z = ±15.
            var c00b = new Point3D(x - headLength / 2, y, z - headWidth / 2);
            var c10b = new Point3D(x + headLength / 2, y, z - headWidth / 2);
            var c11b = new Point3D(x + headLength / 2, y, z + headWidth / 2);
            var p000b = new Point3D(x - headLength / 2, y, z - headWidth / 2);
            var p110b = new Point3D(x + headLength / 2, y, z + headWidth / 2);
            var p010b = new Point3D(x - headLength / 2, y, z + headWidth / 2);
            // showsFront is false, so CreateTriangle swaps the first and last vertex, flipping the
            // winding and the normal.
            CreateTriangle(c00b, c10b, c11b, false, vertices, normals, indices, textures);
            CreateTriangle(p000b, p110b, p010b, false, vertices, normals, indices, textures);

            // The top face repeats the bottom's corners raised by headDepth, with the same vertex
            // order and flag.
            y = centerY + headDepth;
            var c00 = new Point3D(x - headLength / 2, y, z - headWidth / 2);
            var c10 = new Point3D(x + headLength / 2, y, z - headWidth / 2);
            var c11 = new Point3D(x + headLength / 2, y, z + headWidth / 2);
            var p000 = new Point3D(x - headLength / 2, y, z - headWidth / 2);
            var p110 = new Point3D(x + headLength / 2, y, z + headWidth / 2);
            var p010 = new Point3D(x - headLength / 2, y, z + headWidth / 2);
            CreateTriangle(c00, c10, c11, false, vertices, normals, indices, textures);
            CreateTriangle(p000, p110, p010, false, vertices, normals, indices, textures);

            // Side walls, two triangles each, in the order z = −W/2, z = +W/2, x = −L/2, x = +L/2.
            // Each pair lists its corners in its own order, and its flag decides whether
            // CreateTriangle reverses that order.
            CreateTriangle(c00b, c10b, c10, false, vertices, normals, indices, textures);
            CreateTriangle(p000b, c10, c00, false, vertices, normals, indices, textures);
            CreateTriangle(p010b, c11b, p110, true, vertices, normals, indices, textures);
            CreateTriangle(p010b, p110, p010, true, vertices, normals, indices, textures);
            CreateTriangle(c00b, c00, p010, false, vertices, normals, indices, textures);
            CreateTriangle(c00b, p010, p010b, false, vertices, normals, indices, textures);
            CreateTriangle(c10b, c10, c11, true, vertices, normals, indices, textures);
            CreateTriangle(c10b, c11, c11b, true, vertices, normals, indices, textures);
        }

        /// <summary>
        /// 创建一个三角形
        /// </summary>
        public static void CreateTriangle(Point3D a, Point3D b, Point3D c, bool showsFront,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // t0 is the index the first new vertex will get, so the three indices point at the
            // vertices just added; no vertex is shared with another triangle, which keeps one flat
            // normal per face.
            int t0 = vertices.Count;
            vertices.Add(showsFront ? a : c);
            vertices.Add(b);
            vertices.Add(showsFront ? c : a);
            // The normal is computed from the vertices as stored, so it follows the order that
            // showsFront selected.
            Vector3D v1 = CalculateNormal(vertices[t0], vertices[t0 + 1], vertices[t0 + 2]);
            normals.Add(v1);
            normals.Add(v1);
            normals.Add(v1);
            indices.Add(t0);
            indices.Add(t0 + 1);
            indices.Add(t0 + 2);
        }
    }
}
