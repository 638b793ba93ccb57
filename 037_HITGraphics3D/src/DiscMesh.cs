/*
 * Builds a flat ring as a WPF mesh from the diameters and thickness in Values. SetContour samples
 * the inner and outer circles at nRad equal angles into two point lists and hands the outer list
 * to _netGen. Triangulate then reads both lists, divides every coordinate by SCALE, and emits the
 * two flat faces at z = Thickness/SCALE and z = 0 plus the wall along the outer circle.
 * Triangulate needs SetContour to have filled both lists with nRad points each.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract;
using HIT.Data.Graphic.Sc;
using SellaVia.Math;
using HIT.Contract.Sc;


namespace HIT.Graphics3D
{
    class DiscMesh : MeshBase
    {
        /////////////////////////////////////////////////////////////////////////////////////////////
        // Consts

        protected const double SCALE = 1000d;       // skalenfaktor von Milli->Lengt
        /// <summary>
        /// Points per circle. Each step spans 360 / 96 = 3.75 degrees, and Triangulate emits 6
        /// triangles per step, 576 in all.
        /// </summary>
        protected const int nRad = 96;

        ///////////////////////////////////////////////////////////////////////////////////////////
        // Fields

        private List<PointD> contourOut = new List<PointD>();
        /// <summary>
        /// Refilled by SetContour and read at indices 0 to nRad-1 by Triangulate.
        /// </summary>
        private List<PointD> contourIn = new List<PointD>();
        
        //////////////////////////////////////////////////////////////////////////////////////////
        // Constructors

        public DiscMesh()
            : base()
        {
        }

        //////////////////////////////////////////////////////////////////////////////////////////
        // Properties

        public IScDisc Values
        {
            [DebuggerStepThrough]
            get { return (IScDisc)GetValue(ValuesProperty); }
            [DebuggerStepThrough]
            set { SetValue(ValuesProperty, value); }
        }

        /////////////////////////////////////////////////////////////////////////////////////////
        // Functions


        protected override Freezable CreateInstanceCore()
        {
            // Freezable creates copies through this method, so it returns a new DiscMesh.
            return new DiscMesh();
        }

        protected override void SetContour(DependencyPropertyChangedEventArgs e)
        {
            // Cleared so that a repeated call replaces the points instead of extending the lists.
            contourIn.Clear();
            contourOut.Clear();
            // The inner radius is one unit less than half the inner diameter: InnerDiameter 20
            // gives Dz = 9, while OuterDiameter 50 gives A0 = 25.
            double Dz = Values.InnerDiameter / 2.0 - 1;
            double A0 = Values.OuterDiameter / 2.0;
            double step = 360.0 / nRad;
            PointD center = new PointD(0, 0);
            for (int i = 0; i < nRad; ++i)
            {

                // A fresh point on the +X axis is made for each sample and passed with angle
                // step·i to DrivePoint_DEG. Since the call's return value is not used, the result
                // is read back from p1 itself.
                PointD p1 = new PointD(Dz, 0);
                SellaVia.Math.Geo.DrivePoint_DEG(p1, center, step * i);
                contourIn.Add(p1);

                p1 = new PointD(A0, 0);
                SellaVia.Math.Geo.DrivePoint_DEG(p1, center, step * i);
                contourOut.Add(p1);


            }
            // Only the outer contour is handed to _netGen.
            _netGen.Contour = contourOut;
        }


        protected override void Triangulate(
            DependencyPropertyChangedEventArgs args,
            Point3DCollection vertices,
            Vector3DCollection normals,
            Int32Collection indices,
            PointCollection textures)
        {
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();


            // Thickness and all contour coordinates are divided by the same SCALE, so Thickness 5
            // puts the upper face at z = 0.005 and the lower face at z = 0.
            double side = Values.Thickness / SCALE;

            int sideNeg = 0;
            for (int i = 0; i < nRad; ++i)
            {
                int actPosition = i;
                // The modulo wraps the last step back to the first point: for i = 95, nextPosition
                // is 0, which closes the ring.
                int nextPosition = (i + 1) % nRad;

                Point3D actPositionIn = new Point3D(contourIn[actPosition].X / SCALE, contourIn[actPosition].Y / SCALE, side);
                Point3D nextPositionIn = new Point3D(contourIn[nextPosition].X / SCALE, contourIn[nextPosition].Y / SCALE, side);
                Point3D nextPositionOut = new Point3D(contourOut[nextPosition].X / SCALE, contourOut[nextPosition].Y / SCALE, side);
                Point3D actPositionIn2 = new Point3D(contourIn[actPosition].X / SCALE, contourIn[actPosition].Y / SCALE, side);
                Point3D nextPositionOut2 = new Point3D(contourOut[nextPosition].X / SCALE, contourOut[nextPosition].Y / SCALE, side);
                Point3D actPositionOut = new Point3D(contourOut[actPosition].X / SCALE, contourOut[actPosition].Y / SCALE, side);

                // Each ring segment is split into two triangles that share the diagonal from the
                // current inner point to the next outer point; the points ending in 2 repeat
                // coordinates already built.
                CreateTriangle(actPositionIn, nextPositionIn, nextPositionOut, false, vertices, normals, indices, textures);
                CreateTriangle(actPositionIn2, nextPositionOut2, actPositionOut, false, vertices, normals, indices, textures);

                ///---negativ Teil:
                actPositionIn = new Point3D(contourIn[actPosition].X / SCALE, contourIn[actPosition].Y / SCALE, sideNeg);
                nextPositionIn = new Point3D(contourIn[nextPosition].X / SCALE, contourIn[nextPosition].Y / SCALE, sideNeg);
                nextPositionOut = new Point3D(contourOut[nextPosition].X / SCALE, contourOut[nextPosition].Y / SCALE, sideNeg);
                actPositionIn2 = new Point3D(contourIn[actPosition].X / SCALE, contourIn[actPosition].Y / SCALE, sideNeg);
                nextPositionOut2 = new Point3D(contourOut[nextPosition].X / SCALE, contourOut[nextPosition].Y / SCALE, sideNeg);
                actPositionOut = new Point3D(contourOut[actPosition].X / SCALE, contourOut[actPosition].Y / SCALE, sideNeg);

                // The z = 0 face passes true instead of false, so it faces the opposite way from
                // the upper face.
                CreateTriangle(actPositionIn, nextPositionIn, nextPositionOut, true, vertices, normals, indices, textures);
                CreateTriangle(actPositionIn2, nextPositionOut2, actPositionOut, true, vertices, normals, indices, textures);

            }

            // Wall along the outer circle: each step adds one quad between z = side and z = 0,
            // split into two triangles.
            for (int i = 0; i < nRad; ++i)
            {
                int actPosition = i;
                int nextPosition = (i + 1) % nRad;

                Point3D actPositionOut = new Point3D(contourOut[actPosition].X / SCALE, contourOut[actPosition].Y / SCALE, side);
                Point3D nextPositionOut = new Point3D(contourOut[nextPosition].X / SCALE, contourOut[nextPosition].Y / SCALE, side);
                Point3D nextPositionOutSideNeg = new Point3D(contourOut[nextPosition].X / SCALE, contourOut[nextPosition].Y / SCALE, sideNeg);

                Point3D actPositionOut2 = new Point3D(contourOut[actPosition].X / SCALE, contourOut[actPosition].Y / SCALE, side);
                Point3D nextPositionOutSideNeg2 = new Point3D(contourOut[nextPosition].X / SCALE, contourOut[nextPosition].Y / SCALE, sideNeg);
                Point3D actPositionOutSideNeg = new Point3D(contourOut[actPosition].X / SCALE, contourOut[actPosition].Y / SCALE, sideNeg);

                CreateTriangle(actPositionOut, nextPositionOut, nextPositionOutSideNeg, false, vertices, normals, indices, textures);
                CreateTriangle(actPositionOut2, nextPositionOutSideNeg2, actPositionOutSideNeg, false, vertices, normals, indices, textures);
            }
        }

        /////////////////////////////////////////////////////////////////////////////////////////
        // Dependency Properties

        public static readonly DependencyProperty ValuesProperty =
            AHITObject.Register<IScDisc, DiscMesh>(
                "Values",
                (IScDisc)null,
                PropertyChanged);

    }
}
