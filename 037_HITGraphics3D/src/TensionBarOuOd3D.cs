/*
 * Turns a tension bar's part list into a 2D path of points and renders it as tube meshes, one mesh
 * for each run of consecutive points that share material and outer diameter. AddParts walks the
 * parts and appends points through AddLengthPart, AddArcPart and AddShearStudPart, each of which
 * extends the path from the current last point. While it walks, it records run boundaries as point
 * indices in IndexMaterialDiameterList. A final shear stud is split into two runs of its own,
 * using its ds1 and ds2. Each run then becomes a TensionBarPartOuOdMesh over its slice of the
 * shared point list, coloured by material, and is added both to Parts3D and to this model.
 */
using FentaVan.Extensions;
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Graphics3D.Util;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    class TensionBarOuOd3D: TensionBar3D
    {
        #region Private Fileds
        ITensionBar bar;

        /// <summary>
        /// Rebuilt on every AddParts call. Neighbouring runs share their boundary index, so one
        /// run's end equals the next run's start. The mesh loop reads the list in path order.
        /// </summary>
        List<IndexMaterialDiameter> IndexMaterialDiameterList = new List<IndexMaterialDiameter>();//改变外径或材料的节点集

        #endregion
        #region Public Constructors
        /// <summary>
        /// Default constructor
        /// </summary>
        public TensionBarOuOd3D()
        {
            // The bar constructor chains here, so Parts3D already exists before that constructor
            // assigns Length, Diameter and Parts.
            Parts3D = new ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>();
        }

        /// <summary>
        /// Constructs a TensionBarOuOd3D object from a tension bar.
        /// </summary>
        /// <param name="bar">bar</param>
        public TensionBarOuOd3D(ITensionBar bar)
            : this()
        {
            // A null bar leaves the bar field unset and leaves Length, Diameter and Parts at their
            // defaults.
            if (bar == null) { return; }
            this.bar = bar;

            //设置模型的长度和直径
            double length = 0;
            double diameter = 0;
            // Only the length from GetBounds is kept; the diameter it writes is overwritten by the
            // greatest-length diameter on the next line.
            bar.GetBounds(ref length, ref diameter);
            diameter = bar.GetGreatestLengthDiameter();
            // Bar values come in millimetres and are converted to LinearUnit before being stored.
            Length = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(length, Linear.mm, LinearUnit);
            Diameter = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(diameter, Linear.mm, LinearUnit);
            // Parts is assigned last, after Length and Diameter already hold the converted bar
            // values.
            Parts = bar.Part;
        }
        #endregion

        protected override void AddParts(IList<ITensionBarPart> parts)
        {
            // Returns before the run list is cleared, so a null or empty list leaves the runs of
            // an earlier call in place.
            if (parts == null || parts.Count == 0) return;

            //第一步：逐个获取折线段点
            List<Point3D> polyLinePoints = new List<Point3D> { new Point3D(0, 0, 0) };
            // Cleared so that a repeated call does not append its runs onto those of an earlier
            // call.
            IndexMaterialDiameterList.Clear();

            //定义第一段
            IndexMaterialDiameter indexMaterialDiameter = new IndexMaterialDiameter();
            // The first run starts at parts[0].ds; if the next part
            // differs, that run is closed and a new one opened.
            indexMaterialDiameter.StartIndex = 0;
            indexMaterialDiameter.IsStainlessSteel = parts[0].IsStainlessSteel;
            indexMaterialDiameter.Diameter = parts[0].ds;
            IndexMaterialDiameterList.Add(indexMaterialDiameter);
            
            // Each pass first appends the points of parts[i] and then uses the new point count to
            // close or open runs, so run indices always refer to points that already exist.
            for (int i = 0; i < parts.Count; i++)
            {
                //构造index,Material，diameter结构体

                var lengthPart = parts[i] as ITensionBarPartLength;
                // Type checks run in the order length, arc, list, shear stud. A part of any other
                // type adds no points but still takes part in the run comparison below.
                if (lengthPart != null)
                {
                    AddLengthPart(polyLinePoints, lengthPart);
                }
                else
                {
                    var arcPart = parts[i] as ITensionBarPartArc;
                    if (arcPart != null)
                    {
                        AddArcPart(polyLinePoints, arcPart);
                    }
                    else
                    {
                        var listPart = parts[i] as ITensionBarPartList;
                        if (listPart != null)
                        {
                            // Lists are unpacked one level only. Entries that are neither length
                            // nor arc parts, including nested lists and studs, add no points.
                            for (int j = 0; j < listPart.Parts.Count; j++)
                            {
                                lengthPart = listPart.Parts[j] as ITensionBarPartLength;
                                if (lengthPart != null)
                                {
                                    AddLengthPart(polyLinePoints, lengthPart);
                                }
                                else
                                {
                                    arcPart = listPart.Parts[j] as ITensionBarPartArc;
                                    if (arcPart != null)
                                    {
                                        AddArcPart(polyLinePoints, arcPart);
                                    }
                                }
                            }
                        }
                        else
                        {
                            var studPart = parts[i] as ITensionBarPartShearStud;
                            if (studPart != null)
                            {
                                AddShearStudPart(polyLinePoints, studPart);
                            }
                        }
                    }
                }

                //构造List的结构体index

                if (i == parts.Count - 1)//如果是最后一段
                {
                    // A final shear stud's two points are the last two in the path. With eight
                    // points (indices 0–7), the open run ends at 5, a ds1 run covers 5–6 and a ds2
                    // run covers 6–7. If the open run itself started at 5 it would hold no
                    // segment, so it is dropped instead of closed.
                    ITensionBarPartShearStud studPart = parts[i] as ITensionBarPartShearStud;
                    if (studPart != null)
                    {
                        //设置为锚板片材质和半径1
                        if (indexMaterialDiameter.StartIndex == polyLinePoints.Count - 3)
                            IndexMaterialDiameterList.RemoveAt(IndexMaterialDiameterList.Count - 1);//删除之前的
                        else
                            indexMaterialDiameter.EndIndex = polyLinePoints.Count - 3;
                        indexMaterialDiameter = new IndexMaterialDiameter();
                        indexMaterialDiameter.EndIndex = polyLinePoints.Count - 2;
                        indexMaterialDiameter.StartIndex = polyLinePoints.Count - 3;
                        indexMaterialDiameter.IsStainlessSteel = studPart.IsStainlessSteel;
                        indexMaterialDiameter.Diameter = studPart.ds1;
                        IndexMaterialDiameterList.Add(indexMaterialDiameter);
                        //增加新的
                        indexMaterialDiameter = new IndexMaterialDiameter();
                        indexMaterialDiameter.EndIndex = polyLinePoints.Count - 1;
                        indexMaterialDiameter.StartIndex = polyLinePoints.Count - 2;
                        indexMaterialDiameter.IsStainlessSteel = studPart.IsStainlessSteel;
                        indexMaterialDiameter.Diameter = studPart.ds2;
                        IndexMaterialDiameterList.Add(indexMaterialDiameter);
                    }
                    else
                        indexMaterialDiameter.EndIndex = polyLinePoints.Count - 1;
                }
                //每次进行到下一段进行判断,材质/外径不同的
                else if (parts[i + 1].IsStainlessSteel != indexMaterialDiameter.IsStainlessSteel || Math.Abs(parts[i + 1].ds - indexMaterialDiameter.Diameter) > 0.001)
                {
                    // Diameters within 0.001 of the run's stored diameter count as equal. For
                    // example, 12.0 followed by 12.0005 stays one run. 12.0 followed by 16.0
                    // closes this run at the current last point and opens the next run at that
                    // same index.
                    indexMaterialDiameter.EndIndex = polyLinePoints.Count - 1;
                    indexMaterialDiameter = new IndexMaterialDiameter();
                    indexMaterialDiameter.StartIndex = polyLinePoints.Count - 1;
                    indexMaterialDiameter.IsStainlessSteel = parts[i + 1].IsStainlessSteel;
                    indexMaterialDiameter.Diameter = parts[i + 1].ds;
                    IndexMaterialDiameterList.Add(indexMaterialDiameter);
                }

            }

            // With fewer than five path points the last points are used; the view is centred between the
            // fourth and fifth points along X only.
            Center.OffsetX = -(polyLinePoints[Math.Min(4, polyLinePoints.Count - 1)].X + polyLinePoints[Math.Min(3, polyLinePoints.Count - 1)].X) / 2;
            // Only X is centred; the Y and Z offsets are reset to 0 on every call.
            Center.OffsetY = 0;
            Center.OffsetZ = 0;

           
            var Parts3D = this.Parts3D;
            for (int i = 0; i < IndexMaterialDiameterList.Count; i++)
            {
                TensionBarPartOuOdMesh mesh;
                // This matches the second-to-last run, the only one meshed with a different second
                // diameter, taken from the run after it. With a single run the compared index is
                // -1, so it never matches.
                if (i == IndexMaterialDiameterList.Count - 2)//如果是最后一段
                {
                    // The next run's diameter is passed as the second diameter. After a final
                    // shear stud, this is the ds2 of the last run.
                    mesh = new TensionBarPartOuOdMesh(polyLinePoints, IndexMaterialDiameterList[i].StartIndex, IndexMaterialDiameterList[i].EndIndex,
                        IndexMaterialDiameterList[i].Diameter, IndexMaterialDiameterList[i + 1].Diameter);
                }
                else
                {
                    // Every other run, including the last, gets the same diameter at both ends.
                    mesh = new TensionBarPartOuOdMesh(polyLinePoints, IndexMaterialDiameterList[i].StartIndex, IndexMaterialDiameterList[i].EndIndex,
                        IndexMaterialDiameterList[i].Diameter, IndexMaterialDiameterList[i].Diameter);
                }
                   
                // Material comes from the run, not from a part, so all segments of a run share one
                // colour.
                var part = new MeshWrapper3D<ITensionBarPartMesh>(mesh, getMaterial(IndexMaterialDiameterList[i].IsStainlessSteel));
                rotateZ(-90);//绕z轴旋转-90度
                rotateY(90);
                part.AutoRefresh = true;
                Parts3D.Add(part);
                // The wrapper is stored in Parts3D and is also added directly to this model.
                this.Add(part);
            }
        }

        /// <summary>
        /// Appends two points in the stud's rotation direction, first l1 out and then l2 beyond
        /// that. For example, from (100, 0, 0) with Rotation 0, l1 10 and l2 5, it adds (110, 0, 0)
        /// and (115, 0, 0) when LinearUnit is millimetres. AddParts' Count-3 and Count-2 run
        /// indices refer to these two points.
        /// </summary>
        private void AddShearStudPart(List<Point3D> polyLinePoints, ITensionBarPartShearStud studPart)//加入锚板考虑段的点
        {
            double l1 = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(studPart.l1, Linear.mm, LinearUnit);
            double l2 = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(studPart.l2, Linear.mm, LinearUnit);
            // Rotation is given in degrees, while Math.Cos and Math.Sin take radians.
            double angle = studPart.Rotation * Math.PI / 180;

            Point3D lastPoint = polyLinePoints[polyLinePoints.Count - 1];
            Point3D nextPoint = new Point3D(lastPoint.X + Math.Cos(angle) * l1,
                lastPoint.Y + Math.Sin(angle) * l1,
                lastPoint.Z + 0);
            polyLinePoints.Add(nextPoint);
            lastPoint = polyLinePoints[polyLinePoints.Count - 1];
            nextPoint = new Point3D(lastPoint.X + Math.Cos(angle) * l2,
                lastPoint.Y + Math.Sin(angle) * l2,
                lastPoint.Z + 0);
            polyLinePoints.Add(nextPoint);
        }

        /// <summary>
        /// Appends points along an arc that starts at the current last point and turns about the
        /// centre (Mx, My), one point for each step of about 2 degrees.
        /// </summary>
        private static void AddArcPart(List<Point3D> polyLinePoints, ITensionBarPartArc arcPart)
        {
            //圆弧处理,根据圆弧的散点

            double deltX = 0;//根据弧度
            // The span is rounded up before halving. A span from 0 to 90 gives 90 / 2 = 45 steps
            // of 2, and a 45.3 span gives Ceiling 46, so 23 steps of about 1.97. Any span of 1 or
            // less yields 0 steps, and because the loop below then never runs, such an arc adds no
            // points.
            int deltCount = (int)(Math.Ceiling(Math.Abs(arcPart.ArcEnd - arcPart.ArcStart)) / 2d);//每2°插一个点
            if (deltCount == 0) deltX = arcPart.ArcEnd - arcPart.ArcStart;
            else deltX = (arcPart.ArcEnd - arcPart.ArcStart) / deltCount;
            Point3D lastPoint = polyLinePoints[polyLinePoints.Count - 1];
            // Mx and My are scaled by a fixed 0.001, not by the LinearUnit conversion used for
            // lengths.
            Point3D xlPointinterpolate = new Point3D(arcPart.Mx * 0.001, arcPart.My * 0.001, 0);

            for (int i = 1; i <= deltCount; i++)
            {
                // Each point is a fresh copy of the arc's start point, rotated by a growing
                // multiple of the step (deltX, 2·deltX, ...), so rounding from one step does not
                // carry into the next.
                Point3D nextPoint = new Point3D(lastPoint.X, lastPoint.Y, lastPoint.Z);
                Geo.RotationZ(ref nextPoint, xlPointinterpolate, deltX * i);

                polyLinePoints.Add(nextPoint);
            }
        }

        private void AddLengthPart(List<Point3D> polyLinePoints, ITensionBarPartLength lengthPart)
        {
            //构造三者构造的点增加到list里/
            double length = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(lengthPart.Length, Linear.mm, LinearUnit);
            // Degrees to radians, as in AddShearStudPart.
            double angle = lengthPart.Rotation * Math.PI / 180;

            Point3D lastPoint = polyLinePoints[polyLinePoints.Count - 1];
            //获取下个点
            Point3D nextPoint = new Point3D(lastPoint.X + Math.Cos(angle) * length,
                lastPoint.Y + Math.Sin(angle) * length,
                lastPoint.Z + 0);

            // Each straight part adds exactly one point. With Rotation 90 and a converted length
            // of 200, the new point lies 200 above the last one in Y.
            polyLinePoints.Add(nextPoint);
        }

        private Material getMaterial(bool IsStainlessSteel)
        {
           // Each call creates a new brush and material; stainless steel is shown deep sky blue
           // and everything else light grey.
           return new DiffuseMaterial(new SolidColorBrush(IsStainlessSteel ? Colors.DeepSkyBlue : Colors.LightGray));
        }


        #region 内部类        
        /// <summary>
        /// 材质外径结构体
        /// </summary>
        class IndexMaterialDiameter
        {
            private int startIndex;//开始点点数
            private int endIndex;//终点点数
            private bool isStainlessSteel;
            private double diameter; 
           
            /// <summary>
            /// 起始点Index
            /// </summary>
            public int StartIndex { get { return startIndex; } set { startIndex = value; } }
            /// <summary>
            /// 终点Index
            /// </summary>
            public int EndIndex { get { return endIndex; } set { endIndex = value; } }
            /// <summary>
            /// 是否不锈钢
            /// </summary>
            public bool IsStainlessSteel { get { return isStainlessSteel; } set { isStainlessSteel = value; } }
            /// <summary>
            /// 外径
            /// </summary>
            public double Diameter { get { return diameter; } set { diameter = value; } }
        }
        #endregion
    }
}
