/*
 * Builds the 3D graphic of a shear reinforcement bar by walking its parts as a 2D polyline in the
 * XY plane, starting at the origin. Straight parts extend the polyline along their rotation angle,
 * and arc parts add points rotated about a center. While walking, a run list records which ranges
 * of point indices share a stainless steel flag. The polyline is then offset and either mirrored
 * about a horizontal line at the stored mirror axis distance or used to compute a new mirror axis
 * distance. Each run becomes one mesh wrapper colored by material, stored in Parts3D and added to
 * this graphic.
 */
using SellaVia.Measurement;

using HIT.Contract;
using HIT.Graphics3D.Util;

using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D {

    /// <summary>
    /// Represents Hit project or Fea shear reinforcement
    /// </summary>
    internal class ShearBar3D : AGraphic3DBase {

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
            /// StartIndex and EndIndex are inclusive indices into the shared point list.
            /// Neighbouring runs share their boundary point, because a new run starts at the same
            /// index where the previous run ended.
            /// </summary>
            public int StartIndex { get => startIndex; set => startIndex = value; }
            public int EndIndex { get => endIndex; set => endIndex = value; }

            public bool IsStainlessSteel { get => isStainlessSteel; set => isStainlessSteel = value; }
            public double Diameter { get => diameter; set => diameter = value; }
        }
        /// <summary>
        /// Holds the meshes created by AddParts, one per material run. Clear removes the entries
        /// from this list.
        /// </summary>
        private List<MeshWrapper3D<ShearBarPartMesh>> Parts3D;
        private IShearReinforcement bar;
        /// <summary>
        /// Comes from the constructor and is read as the mirror line when the bar is mirrored. For
        /// an unmirrored bar, AddParts replaces it with a value computed from the built polyline.
        /// </summary>
        private double mirrorAxisDistance = 0;
        private List<IndexMaterialDiameter> IndexMaterialDiameterList = new List<IndexMaterialDiameter>();

        public ShearBar3D() {
            Parts3D = new List<MeshWrapper3D<ShearBarPartMesh>>();
        }

        /// <summary>
        /// The bar and axis distance must be stored before Refresh, because AddParts reads both of
        /// them.
        /// </summary>
        public ShearBar3D(IShearReinforcement bar, double mirrorAxisDistance) : this() {
            this.bar = bar;
            this.mirrorAxisDistance = mirrorAxisDistance;
            this.Refresh();
        }

        public double MirrorAxisDistance => mirrorAxisDistance;
        /// <summary>
        /// Removes entries from the front until the list is empty; a null list is left alone.
        /// </summary>
        private void Clear() {
            if (Parts3D != null) {
                while (0 < Parts3D.Count) {
                    Parts3D.RemoveAt(0);
                }
            }
        }

        /// <summary>
        /// Clear runs first, so meshes from an earlier build are not kept in Parts3D next to the
        /// new ones.
        /// </summary>
        private void Refresh() {
            this.Clear();
            AddParts(bar.Part);
        }

        private void AddParts(IList<IShearReinforcementPart> parts) {
            // A null or empty part list produces no points, no runs and no meshes.
            if (parts != null && parts.Count > 0) {
                List<Point3D> Point = new List<Point3D>();
                List<bool> isStainlessSteels = new List<bool>();
                // The offsets are applied to every point only after the whole walk, so the parts
                // are first built around the origin.
                double offsetX = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(bar.OffsetX, Linear.mm, Linear.m);
                double offsetY = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(bar.OffsetY, Linear.mm, Linear.m);
                double diameter = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(bar.Diameter, Linear.mm, Linear.m);
                // Every part appends points relative to the last point in this list, so the order
                // of the parts decides the shape.
                Point.Add(new Point3D(0, 0, 0));
                this.IndexMaterialDiameterList.Clear();
                // The first run starts at index 0 with the first part's stainless flag. Every run
                // in this class gets bar.Diameter as given.
                IndexMaterialDiameter imd = new IndexMaterialDiameter() {
                    StartIndex = 0,
                    IsStainlessSteel = parts[0].IsStainlessSteel,
                    Diameter = bar.Diameter
                };
                this.IndexMaterialDiameterList.Add(imd);

                for (int i = 0; i < parts.Count; i++) {
                    IShearReinforcementPartLength reinforcmentBarPartStraight = parts[i] as IShearReinforcementPartLength;
                    if (reinforcmentBarPartStraight != null) {
                        double Length = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(reinforcmentBarPartStraight.Length, Linear.mm, this.LinearUnit);
                        // Rotation is read in degrees. For example, length 0.2 at 90 degrees moves
                        // the last point by about (0, 0.2).
                        double Angle = reinforcmentBarPartStraight.Rotation * Math.PI / 180;
                        Point3D lastPoint = Point[Point.Count - 1];
                        Point3D point = new Point3D(lastPoint.X + Math.Cos(Angle) * Length, lastPoint.Y + Math.Sin(Angle) * Length, lastPoint.Z + 0);
                        Point.Add(point);
                    } else {
                        IShearReinforcementPartArc arc = parts[i] as IShearReinforcementPartArc;
                        if (arc != null) {
                            // Sweep degrees are rounded up and then truncated after dividing by 9.
                            // For example, a 90 degree sweep gives 10 steps of 9 degrees, and a
                            // 100 degree sweep gives 11 steps of about 9.09 degrees. A sweep under
                            // 9 degrees uses a single step.
                            int Subparts = Math.Max(1, (int)(Math.Ceiling(Math.Abs(arc.ArcEnd - arc.ArcStart)) / 9));
                            // The step keeps the sign of the sweep, so a negative sweep turns the
                            // other way. Each added point rotates the same start point by j steps
                            // rather than rotating the previous point.
                            double Angle = (arc.ArcEnd - arc.ArcStart) / Subparts;
                            Point3D lastPoint = Point[Point.Count - 1];
                            // The center is Mx and My scaled by 0.001, used as coordinates in the
                            // polyline without adding lastPoint.
                            Point3D center = new Point3D(arc.Mx * 0.001, arc.My * 0.001, 0);
                            for (int j = 1; j <= Subparts; j++) {
                                Point3D point = new Point3D(lastPoint.X, lastPoint.Y, lastPoint.Z);
                                Geo.RotationZ(ref point, center, Angle * j);
                                Point.Add(point);
                            }
                        }
                    }
                    // After the last part, the open run is closed at the final point. Otherwise a
                    // run is closed, and a new one starts, only when the next part's stainless
                    // flag differs; diameter never splits a run here. For example, flags false,
                    // false, true give two runs that meet at the end point of the second part.
                    if (i == parts.Count - 1) {
                        imd.EndIndex = Point.Count - 1;
                    } else {
                        if (parts[i + 1].IsStainlessSteel != imd.IsStainlessSteel) {
                            imd.EndIndex = Point.Count - 1;
                            imd = new IndexMaterialDiameter() {
                                StartIndex = Point.Count - 1,
                                IsStainlessSteel = parts[i + 1].IsStainlessSteel,
                                Diameter = bar.Diameter
                            };
                            this.IndexMaterialDiameterList.Add(imd);
                        }
                    }
                }
                Geo.Translate(Point, offsetX, offsetY, 0);
                // Both line points share the Y value mirrorAxisDistance, so the reflection is
                // across a horizontal line. The shift that follows moves the result down by that
                // same distance.
                if (bar.Mirrored) {
                    Geo.Mirror2D(Point, new Point3D(0, mirrorAxisDistance, 0), new Point3D(100, mirrorAxisDistance, 0));
                    Geo.Translate(Point, 0, -mirrorAxisDistance, 0);
                }
                else {
                    // For example, a bounds height of 0.3, a converted diameter of 0.01 and
                    // offsetY 0.05 give 0.3 + 0.005 + 0.05 = 0.355, which is then readable through
                    // MirrorAxisDistance.
                    System.Drawing.RectangleF rect = Geo.GetBounds2D(Point);
                    this.mirrorAxisDistance = rect.Height;

                    this.mirrorAxisDistance += MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(bar.Diameter, Linear.mm, this.LinearUnit) / 2;
                    this.mirrorAxisDistance += offsetY;
                }
                // Every mesh receives the full point list together with its run's index range.
                // Stainless runs get one color and all others get another.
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
        /// Builds a new diffuse material on each call; stainless steel is told apart only by its
        /// color.
        /// </summary>
        private Material getMaterial(bool IsStainlessSteel) {
            return new DiffuseMaterial(new SolidColorBrush(IsStainlessSteel ? Colors.DeepSkyBlue : Colors.LightGray));
        }

        /// <summary>
        /// Property changes are ignored; the geometry is built only through the constructor that
        /// takes a bar.
        /// </summary>
        protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs args) {
        }
    }
}
