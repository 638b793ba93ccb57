/*
 * Builds the 3D graphic of a shear reinforcement bar from its bar parts, walking them as a 2D
 * polyline in the XY plane from the origin. Straight parts step along the angle of their direction
 * vector. Arc parts add points rotated about a center placed relative to the current end point.
 * Consecutive parts with the same stainless flag and diameter form one run of point indices, and
 * each run becomes a mesh wrapper colored by material, stored in Parts3D and added to this
 * graphic. No offset or mirroring is applied.
 */
using SellaVia.Measurement;

using HIT.Contract;
using HIT.Data.Graphic.Sc;
using HIT.Graphics3D.Util;

using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract.Sc;

namespace HIT.Graphics3D {
    /// <summary>
    /// Represents Hit project or Fea shear reinforcement
    /// </summary>
    internal class ShearBarSc3D : AGraphic3DBase {
        /// <summary>
        /// Index collection that contains startIndex and endIndex in Graphic3D.Points
        /// in where material and diameter is same
        /// IsStainleassSteel, Diameter
        /// </summary>
        private class IndexMaterialDiameter {
            private int startIndex;
            private int endIndex;
            private bool isStainlessSteel;
            private double diameter;
            /// <summary>
            /// The indices are inclusive. A new run starts at the index where the previous run
            /// ended, so neighbouring runs share one point.
            /// </summary>
            public int StartIndex { get => startIndex; set => startIndex = value; }
            public int EndIndex { get => endIndex; set => endIndex = value; }
            public bool IsStainlessSteel { get => isStainlessSteel; set => isStainlessSteel = value; }
            public double Diameter { get => diameter; set => diameter = value; }
        }
        private List<MeshWrapper3D<ShearBarPartMesh>> Parts3D;
        /// <summary>
        /// Refresh reads BarParts from it, so it must be set before Refresh runs.
        /// </summary>
        private IScShearReinforcementBar bar;        
        private List<IndexMaterialDiameter> IndexMaterialDiameterList = new List<IndexMaterialDiameter>();
        public ShearBarSc3D() {
            Parts3D = new List<MeshWrapper3D<ShearBarPartMesh>>();
        }

        public ShearBarSc3D(IScShearReinforcementBar bar) : this() {
            this.bar = bar;
            this.Refresh();
        }

        /// <summary>
        /// Empties the list from the front; a null list is skipped.
        /// </summary>
        private void Clear() {
            if (Parts3D != null) {
                while (0 < Parts3D.Count) {
                    Parts3D.RemoveAt(0);
                }
            }
        }

        /// <summary>
        /// Clearing first keeps meshes from an earlier build out of Parts3D.
        /// </summary>
        private void Refresh() {
            this.Clear();
            AddParts(bar.BarParts);
        }

        private void AddParts(IList<IScReinforcmentBarPart> parts) {
            // A null or empty part list builds nothing.
            if (parts != null && parts.Count > 0) {
                List<Point3D> Point = new List<Point3D>();
                List<bool> isStainlessSteels = new List<bool>();
                // All parts are chained from the origin, each continuing from the last point
                // added.
                Point.Add(new Point3D(0, 0, 0));
                this.IndexMaterialDiameterList.Clear();
                // The first run takes both its flag and its diameter from the first part, so each
                // run keeps its own part diameter.
                IndexMaterialDiameter imd = new IndexMaterialDiameter() {
                    StartIndex = 0,
                    IsStainlessSteel = parts[0].StainlessSteel,
                    Diameter = parts[0].Diameter
                };
                this.IndexMaterialDiameterList.Add(imd);

                for (int i = 0; i < parts.Count; i++) {
                    IScReinforcementBarPartStraight reinforcmentBarPartStraight = parts[i] as IScReinforcementBarPartStraight;
                    if (reinforcmentBarPartStraight != null) {
                        double Length = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(reinforcmentBarPartStraight.Length, Linear.mm, this.LinearUnit);
                        // The direction is cast to Vector2D, and its Angle is treated as degrees.
                        // For example, 180 degrees with length 0.1 moves the point by about (-0.1,
                        // 0).
                        double Angle = ((SellaVia.Math.Vector2D)reinforcmentBarPartStraight.Direction).Angle * Math.PI / 180;
                        Point3D lastPoint = Point[Point.Count - 1];
                        Point3D point = new Point3D(lastPoint.X + Math.Cos(Angle) * Length, lastPoint.Y + Math.Sin(Angle) * Length, lastPoint.Z + 0);
                        Point.Add(point);
                    } else {
                        IScReinforcementBarPartArc arc = parts[i] as IScReinforcementBarPartArc;
                        if (arc != null) {
                            // Same stepping as the other bar types: 90 degrees gives 10 steps, and
                            // under 9 degrees uses a single step.
                            int Subparts = Math.Max(1, (int)(Math.Ceiling(Math.Abs(arc.ArcEnd - arc.ArcStart)) / 9));
                            // The step keeps the sign of the sweep, and point j is the start point
                            // rotated by j steps.
                            double Angle = (arc.ArcEnd - arc.ArcStart) / Subparts;
                            Point3D lastPoint = Point[Point.Count - 1];
                            // The center is lastPoint plus Mx and My scaled by 0.001, so an arc is
                            // placed relative to where the previous part ended.
                            Point3D center = new Point3D(lastPoint.X + arc.Mx * 0.001, lastPoint.Y + arc.My * 0.001, 0);
                            for (int j = 1; j <= Subparts; j++) {
                                Point3D point = new Point3D(lastPoint.X, lastPoint.Y, lastPoint.Z);
                                Geo.RotationZ(ref point, center, Angle * j);
                                Point.Add(point);
                            }
                        }
                    }
                    // A run closes at the last part, or when the next part changes stainless flag
                    // or diameter. For example, diameters 8, 8, 10 with equal flags give two runs
                    // split at the end point of the second part.
                    if (i == parts.Count - 1) {
                        imd.EndIndex = Point.Count - 1;
                    } else if (parts[i + 1].StainlessSteel != imd.IsStainlessSteel || parts[i + 1].Diameter != imd.Diameter) {
                        imd.EndIndex = Point.Count - 1;
                        imd = new IndexMaterialDiameter() {
                            StartIndex = Point.Count - 1,
                            IsStainlessSteel = parts[i + 1].StainlessSteel,
                            Diameter = parts[i + 1].Diameter
                        };
                        this.IndexMaterialDiameterList.Add(imd);
                    }
                }
                Geo.GetBounds2D(Point);
                // Each run becomes its own mesh over the shared point list, with a diameter and
                // color taken from that run.
                for (int i = 0; i < this.IndexMaterialDiameterList.Count; i++) {
                    MeshWrapper3D<ShearBarPartMesh> meshModel = new MeshWrapper3D<ShearBarPartMesh>(new ShearBarPartMesh(Point, this.IndexMaterialDiameterList[i].StartIndex, this.IndexMaterialDiameterList[i].EndIndex, this.IndexMaterialDiameterList[i].Diameter), this.getMaterial(this.IndexMaterialDiameterList[i].IsStainlessSteel));
                    rotateZ(90);
                    rotateY(90);
                    rotateX(-90);
                    meshModel.AutoRefresh = true;
                    this.Parts3D.Add(meshModel);
                    Add(meshModel);
                }
            }
        }

        /// <summary>
        /// Builds a new diffuse material per call, using one color for stainless steel and another
        /// for everything else.
        /// </summary>
        private Material getMaterial(bool IsStainlessSteel) {
            return new DiffuseMaterial(new SolidColorBrush(IsStainlessSteel ? Colors.DeepSkyBlue : Colors.LightGray));
        }

        /// <summary>
        /// Property changes have no effect; the geometry comes only from the constructor that takes
        /// a bar.
        /// </summary>
        protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs args) {
        }
    }
}
