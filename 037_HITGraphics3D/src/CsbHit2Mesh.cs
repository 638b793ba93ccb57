/*
 * Builds a fixed-size WPF 3D mesh in the current linear unit. It consists of a box sized in
 * millimetres and converted through ConvertMMtoLinearUnit, plus two swept profile pieces placed at
 * opposite Z ends. Each piece stacks PointFactory cross-sections at falling heights: a straight
 * drop, a ten-step arc, a second ten-step arc and a final drop. Consecutive sections are joined
 * with rectangles, and the first and last sections are capped with createCover fans. Every size
 * comes from constants; Length and Data are registered with change callbacks, but Triangulate
 * reads neither of them.
 */
namespace HIT.Graphics3D
{
    using System;
    using System.Collections.Generic;
    using System.Windows;
    using System.Windows.Media;
    using System.Windows.Media.Media3D;
    using System.Data;
    using HIT.Contract;
    using HIT.Graphics3D.Factories;
    using SellaVia.Math;

    class CsbHit2Mesh : MeshGeneratorBase
    {
        public static readonly DependencyProperty LengthProperty = DependencyProperty.Register(
          "Length",
          typeof(double),
          typeof(CsbHit2Mesh),
          new PropertyMetadata(
              (double)1.0,
              MeshGeneratorBase.PropertyChanged));

        /// <summary>
        /// As a WPF default value, this single CsbData instance is shared by every CsbHit2Mesh that
        /// does not set its own.
        /// </summary>
        public static readonly DependencyProperty DataProperty = DependencyProperty.Register(
            "Data",
            typeof(CsbData),
            typeof(CsbHit2Mesh),
            new PropertyMetadata(
                new CsbData(),
                MeshGeneratorBase.PropertyChanged));

        public CsbHit2Mesh()
        {
        }

        /// <summary>
        /// Read-only and fixed at 83 mm in the current unit. It has no dependency property, so it
        /// cannot be bound or set.
        /// </summary>
        public double Height
        {
            get
            {
                return ConvertMMtoLinearUnit(83);
            }
        }

        public double Length
        {
            get
            {
                return (double)this.GetValue(LengthProperty);
            }

            set
            {
                this.SetValue(LengthProperty, value);
            }
        }

        public CsbData Data
        {
            get
            {
                return (CsbData)this.GetValue(DataProperty);
            }

            set
            {
                this.SetValue(DataProperty, value);
            }
        }

        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Clearing first means each call rebuilds the whole mesh from scratch.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();

            var hitw = ConvertMMtoLinearUnit(12.5);
            var hitd = ConvertMMtoLinearUnit(30);
            var hitheight = Height;
            // The box spans hitd in X, Height in Y and hitl in Z. Here hitl is 953.6 mm minus two
            // hitw, which gives 928.6 mm, so hitz2 is 464.3 mm before conversion.
            var hitl = ConvertMMtoLinearUnit(953.6) - 2 * hitw;

            var hitx2 = hitd / 2;
            var hity2 = hitheight / 2;
            var hitz2 = hitl / 2;

            //横⾯
            var sbbp0 = new Point3D(hitx2, -hity2, -hitz2);
            // Four box faces are built (+X, -X, top and bottom), each as two triangles sharing a
            // diagonal. No faces are built at Z = ±hitz2.
            var sbbp1 = new Point3D(hitx2, -hity2, hitz2);
            var sbbp2 = new Point3D(hitx2, hity2, hitz2);
            var sbtp0 = new Point3D(hitx2, hity2, hitz2);
            var sbtp1 = new Point3D(hitx2, hity2, -hitz2);
            var sbtp2 = new Point3D(hitx2, -hity2, -hitz2);
            createTriangle(sbbp0, sbbp1, sbbp2, true, vertices, normals, indices, textures);
            createTriangle(sbtp0, sbtp1, sbtp2, true, vertices, normals, indices, textures);
            //横⾯
            var stbp0 = new Point3D(-hitx2, -hity2, -hitz2);
            // Opposite faces use opposite createTriangle flags (+X true, -X false, top true,
            // bottom false), matching their mirrored vertex orders.
            var stbp1 = new Point3D(-hitx2, -hity2, hitz2);
            var stbp2 = new Point3D(-hitx2, hity2, hitz2);
            var sttp0 = new Point3D(-hitx2, hity2, hitz2);
            var sttp1 = new Point3D(-hitx2, hity2, -hitz2);
            var sttp2 = new Point3D(-hitx2, -hity2, -hitz2);
            createTriangle(stbp0, stbp1, stbp2, false, vertices, normals, indices, textures);
            createTriangle(sttp0, sttp1, sttp2, false, vertices, normals, indices, textures);
            //顶部
            var tbp0 = new Point3D(-hitx2, hity2, -hitz2);
            var tbp1 = new Point3D(hitx2, hity2, -hitz2);
            var tbp2 = new Point3D(hitx2, hity2, hitz2);
            var ttp0 = new Point3D(hitx2, hity2, hitz2);
            var ttp1 = new Point3D(-hitx2, hity2, hitz2);
            var ttp2 = new Point3D(-hitx2, hity2, -hitz2);
            createTriangle(tbp0, tbp1, tbp2, true, vertices, normals, indices, textures);
            createTriangle(ttp0, ttp1, ttp2, true, vertices, normals, indices, textures);

            // 底部
            var bvp0 = new Point3D(-hitx2, -hity2, -hitz2);
            var bvp1 = new Point3D(hitx2, -hity2, -hitz2);
            var bvp2 = new Point3D(hitx2, -hity2, hitz2);
            var bcp0 = new Point3D(hitx2, -hity2, hitz2);
            var bcp1 = new Point3D(-hitx2, -hity2, hitz2);
            var bcp2 = new Point3D(-hitx2, -hity2, -hitz2);
            createTriangle(bvp0, bvp1, bvp2, false, vertices, normals, indices, textures);
            createTriangle(bcp0, bcp1, bcp2, false, vertices, normals, indices, textures);

            // 载重牛腿
            var profileWidth = ConvertMMtoLinearUnit(30);
            // These section parameters are shared by every cross-section of both pieces. Only the
            // width argument and the height change from section to section.
            var cornerRadius = ConvertMMtoLinearUnit(13.5);
            var straightHeight = ConvertMMtoLinearUnit(52.5 );
            // cornerPartition is a plain count passed to PointFactory and is not converted to a unit.
            var cornerPartition = 10;

            // Matrix3D.Rotate and Translate append to the matrix. Section points are therefore
            // turned -90° about Y first and then moved to X = profileWidth/2, Z = hitz2.
            var transform = new Matrix3D();
            transform.Rotate(new Quaternion(new Vector3D(0, 1, 0), -90));
            transform.Translate(new Vector3D(profileWidth / 2, 0, hitz2));

            List<Point3D> before;
            List<Point3D> after;
            // The first band is a straight drop of straightHeight at width hitw. Rectangles pair
            // point i and point i+1 of both lists, so the sections need equal point counts.
            before = PointFactory.getDSLPathPoints3D(hitw, profileWidth, cornerRadius, cornerPartition, hity2, transform);
            after = PointFactory.getDSLPathPoints3D(hitw, profileWidth, cornerRadius, cornerPartition, hity2 - straightHeight, transform);

            for (int i = 0; i < before.Count - 1; i++)
            {
                createRectangle(after[i], after[i + 1], before[i + 1], before[i], true, vertices, normals, indices, textures);
            }
            // The top cap uses the first section with the true flag; the bottom cap later uses
            // false.
            createCover(before, true, vertices, normals, indices, textures);
            // 直线
            var n1 = 10;
            // Ten steps divide theta evenly. After the loop, bw and bh hold the last step's
            // values, which the next arc builds on.
            var n1l = ConvertMMtoLinearUnit( 30.8);

             var theta = 0.8829179217022325;
            var n1angle = theta/ n1;
            double bw = 0;
            double bh = 0;
            for (int i = 1; i <= n1; i++)
            {

                // Width and drop trace a 30.8 mm radius arc. At the last step, bw equals
                // 30.8*(1-cos theta) and bh equals 30.8*sin theta.
                bw = n1l * (1 - Math.Cos(i * n1angle));
                // With the given theta, the last step comes to about 11.2 mm of extra width and
                // 23.8 mm of drop before conversion.
                bh = n1l * Math.Sin(i * n1angle);
                // Each new section becomes the lower edge of the next band, so sections must be
                // produced strictly top to bottom.
                before = after;
                after = PointFactory.getDSLPathPoints3D(hitw + bw, profileWidth, cornerRadius, cornerPartition, hity2 - straightHeight - bh, transform);

                for (int ii = 0; ii < before.Count - 1; ii++)
                {
                    createRectangle(after[ii], after[ii + 1], before[ii + 1], before[ii], true, vertices, normals, indices, textures);
                }
            }

            //弧线
            n1l = ConvertMMtoLinearUnit( 3.5);

            // pw freezes the width reached by the first arc. The second arc adds to pw rather than
            // to hitw.
            var pw = hitw + bw;


            // Reads the Y of the last section's first point as it stands after the transform.
            var pendH = after[0].Y;
            for (int i = 1; i <= n1; i++)
            {
                // This small 3.5 mm arc grows in width by cos(theta-i*step)-cos(theta), which is
                // zero at i=0, so it joins the first arc without a jump.
                bw = n1l * ((Math.Cos(theta - i * n1angle)) - Math.Cos(theta));
                // At i = n1, this arc has added 3.5·(1−cos θ), about 1.3 mm of width, and 3.5·sin
                // θ, about 2.7 mm of drop.
                bh = n1l * (Math.Sin(i * n1angle));
                before = after;
                after = PointFactory.getDSLPathPoints3D(pw + bw, profileWidth, cornerRadius, cornerPartition, pendH - bh, transform);
                for (int ii = 0; ii < before.Count - 1; ii++)
                {
                    createRectangle(after[ii], after[ii + 1], before[ii + 1], before[ii], true, vertices, normals, indices, textures);
                }
            }

            // The final band keeps the last width and runs straight down to -hity2, the bottom of
            // the box.
            before = after;
            after = PointFactory.getDSLPathPoints3D(pw + bw, profileWidth, cornerRadius, cornerPartition, -hity2, transform);
            for (int i = 0; i < before.Count - 1; i++)
            {
                createRectangle(after[i], after[i + 1], before[i + 1], before[i], true, vertices, normals, indices, textures);
            }
            // Bottom cap of the first piece, using the flag opposite to its top cap.
            createCover(after, false, vertices, normals, indices, textures);




            // The second piece is turned +90° about Y, then 180° about Z, and then moved to Z =
            // -hitz2, before the same section sequence is built.
            transform = new Matrix3D();
            transform.Rotate(new Quaternion(new Vector3D(0, 1, 0), 90));
            transform.Rotate(new Quaternion(new Vector3D(0, 0, 1), 180));
            transform.Translate(new Vector3D(profileWidth / 2, 0, -hitz2));

           
            before = PointFactory.getDSLPathPoints3D(hitw, profileWidth, cornerRadius, cornerPartition, hity2, transform);
            after = PointFactory.getDSLPathPoints3D(hitw, profileWidth, cornerRadius, cornerPartition, hity2 - straightHeight, transform);

            for (int i = 0; i < before.Count - 1; i++)
            {
                createRectangle(after[i], after[i + 1], before[i + 1], before[i], true, vertices, normals, indices, textures);
            }
            createCover(before, true, vertices, normals, indices, textures);
            // 直线
            n1 = 10;
            // Reassigning these values and resetting bw and bh makes this piece's arcs start from
            // the same state as the first piece's arcs.
            n1l = ConvertMMtoLinearUnit(30.8); 

            theta = 0.8829179217022325;
            n1angle = theta / n1;
            bw = 0;
            bh = 0;
            for (int i = 1; i <= n1; i++)
            {

                bw = n1l * (1 - Math.Cos(i * n1angle));
                bh = n1l * Math.Sin(i * n1angle);
                before = after;
                after = PointFactory.getDSLPathPoints3D(hitw + bw, profileWidth, cornerRadius, cornerPartition, hity2 - straightHeight - bh, transform);

                for (int ii = 0; ii < before.Count - 1; ii++)
                {
                    createRectangle(after[ii], after[ii + 1], before[ii + 1], before[ii], true, vertices, normals, indices, textures);
                }
            }

            //弧线
            n1l = ConvertMMtoLinearUnit(3.5);

            pw = hitw + bw;


            // Here the height is computed as the drop reached by the first arc, not read from
            // after[0].Y. This transform turns 180° about Z, which flips the sign of Y.
            pendH = hity2 - straightHeight - bh;
            for (int i = 1; i <= n1; i++)
            {
                bw = n1l * ((Math.Cos(theta - i * n1angle)) - Math.Cos(theta));
                bh = n1l * (Math.Sin(i * n1angle));
                before = after;
                after = PointFactory.getDSLPathPoints3D(pw + bw, profileWidth, cornerRadius, cornerPartition, pendH - bh, transform);
                for (int ii = 0; ii < before.Count - 1; ii++)
                {
                    createRectangle(after[ii], after[ii + 1], before[ii + 1], before[ii], true, vertices, normals, indices, textures);
                }
            }

            before = after;
            after = PointFactory.getDSLPathPoints3D(pw + bw, profileWidth, cornerRadius, cornerPartition, -hity2, transform);
            for (int i = 0; i < before.Count - 1; i++)
            {
                createRectangle(after[i], after[i + 1], before[i + 1], before[i], true, vertices, normals, indices, textures);
            }
            // Bottom cap of the second piece.
            createCover(after, false, vertices, normals, indices, textures);


        }

        /// <summary>
        /// Closes a section with a triangle fan centred on the midpoint of its first and last
        /// points. For example, five points give four triangles that share the point halfway
        /// between points[0] and points[4]. An empty list makes sumNum -1, and the indexer then
        /// throws.
        /// </summary>
        protected void createCover(List<Point3D> points, bool showsFront, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            var sumNum = points.Count - 1;

            var tp = new Point3D((points[0].X + points[sumNum].X) / 2, (points[0].Y + points[sumNum].Y) / 2, (points[0].Z + points[sumNum].Z) / 2);

            for (int i = 0; i < points.Count - 1; i++)
            {
                // The fan passes showsFront, so the flag sets which side of the cap faces out.
                createTriangle(tp, points[i], points[i + 1], showsFront, vertices, normals, indices, textures);
            }
        }

        /// <summary>
        /// Freezable cloning calls this to obtain a blank CsbHit2Mesh.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new CsbHit2Mesh();
        }

        /// <summary>
        /// Every fixed millimetre size in Triangulate passes through here, so the mesh scale
        /// follows LinearUnit.
        /// </summary>
        protected double ConvertMMtoLinearUnit(double value)
        {
            return SellaVia.Measurement.Linear.Convert(value, SellaVia.Measurement.Linear.mm, this.LinearUnit);
        }
    }
}
