/*
 * Rebuilds a closed solid in the given mesh collections each time it is triangulated: a four-sided
 * body open at both ends, and at each end a cap swept from profile paths returned by
 * PointFactory.getDSLPathPoints3D. Each cap is built in two halves. Each half stitches successive
 * paths into bands of rectangles, first along an arc of radius 30.8 mm, then along one of 3.5 mm,
 * then straight out to the body's top or bottom, and closes the last path with createCover. One
 * local matrix places the front cap at z = +sideL and another places the back cap at z = -sideL,
 * and both caps run the same sequence of sweeps.
 */
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Graphics3D.Factories;

namespace HIT.Graphics3D
{
    class CsbHit2xMesh : CsbHit2Mesh
    {
        public CsbHit2xMesh()
        {
        }

        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // All four collections are emptied first, so each call replaces the previous geometry
            // instead of adding to it.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();


            // Height is used as given, while the widths and Length go through
            // ConvertMMtoLinearUnit. l is the body length between the caps: for Length = 200 the
            // converted argument is 148 mm, and two bevels are then subtracted from the result.
            double bevel = ConvertMMtoLinearUnit(12.5); // Fase
            double b = ConvertMMtoLinearUnit(30);
            double h = this.Height;
            double l = ConvertMMtoLinearUnit(71.6 + this.Length - 123.6) - 2 * bevel;
            double sideA = b / 2;
            double sideH = h / 2;
            double sideL = l / 2;

            // Each body face is one quad split into two triangles along the diagonal from point 1
            // to point 3 (points 4 and 6 repeat 3 and 1). The faces at x = -sideA and y = -sideH
            // pass false instead of true, so they face the other way from their partners. There
            // are no body faces at z = ±sideL, where the caps go.
            Point3D left_1 = new Point3D(sideA, -sideH, -sideL);
            Point3D left_2 = new Point3D(sideA, -sideH, sideL);
            Point3D left_3 = new Point3D(sideA, sideH, sideL);
            Point3D left_4 = new Point3D(sideA, sideH, sideL);
            Point3D left_5 = new Point3D(sideA, sideH, -sideL);
            Point3D left_6 = new Point3D(sideA, -sideH, -sideL);
            createTriangle(left_1, left_2, left_3, true, vertices, normals, indices, textures);
            createTriangle(left_4, left_5, left_6, true, vertices, normals, indices, textures);

            left_1 = new Point3D(-sideA, -sideH, -sideL);
            left_2 = new Point3D(-sideA, -sideH, sideL);
            left_3 = new Point3D(-sideA, sideH, sideL);
            left_4 = new Point3D(-sideA, sideH, sideL);
            left_5 = new Point3D(-sideA, sideH, -sideL);
            left_6 = new Point3D(-sideA, -sideH, -sideL);
            createTriangle(left_1, left_2, left_3, false, vertices, normals, indices, textures);
            createTriangle(left_4, left_5, left_6, false, vertices, normals, indices, textures);

            left_1 = new Point3D(-sideA, sideH, -sideL);
            left_2 = new Point3D(sideA, sideH, -sideL);
            left_3 = new Point3D(sideA, sideH, sideL);
            left_4 = new Point3D(sideA, sideH, sideL);
            left_5 = new Point3D(-sideA, sideH, sideL);
            left_6 = new Point3D(-sideA, sideH, -sideL);
            createTriangle(left_1, left_2, left_3, true, vertices, normals, indices, textures);
            createTriangle(left_4, left_5, left_6, true, vertices, normals, indices, textures);

            left_1 = new Point3D(-sideA, -sideH, -sideL);
            left_2 = new Point3D(sideA, -sideH, -sideL);
            left_3 = new Point3D(sideA, -sideH, sideL);
            left_4 = new Point3D(sideA, -sideH, sideL);
            left_5 = new Point3D(-sideA, -sideH, sideL);
            left_6 = new Point3D(-sideA, -sideH, -sideL);
            createTriangle(left_1, left_2, left_3, false, vertices, normals, indices, textures);
            createTriangle(left_4, left_5, left_6, false, vertices, normals, indices, textures);

            // Fixed profile sizes in millimetres, converted once; cornerPartition sets how many
            // points each profile corner gets.
            double profileWidth = ConvertMMtoLinearUnit(30);
            double cornerRadius = ConvertMMtoLinearUnit(13.5);
            double straightHeight = ConvertMMtoLinearUnit(52.5);
            int cornerPartition = 10;

            System.Windows.Media.Media3D.Matrix3D localMatrix;

            localMatrix = new Matrix3D();
            // Rotate and Translate append to the matrix, so profile points are first turned -90°
            // about Y and then moved to the front end at z = sideL.
            localMatrix.Rotate(new Quaternion(new Vector3D(0, 1, 0), -90));
            localMatrix.Translate(new System.Windows.Media.Media3D.Vector3D(profileWidth / 2, 0, sideL));
            // The two paths differ only in the fifth argument, -sideH + straightHeight versus
            // sideH - straightHeight. The loop joins points i and i+1 of both into one rectangle
            // and indexes inner with outer's count, so both paths must have the same number of
            // points.
            var outer = PointFactory.getDSLPathPoints3D(bevel, profileWidth, cornerRadius, cornerPartition, -sideH + straightHeight, localMatrix);
            var inner = PointFactory.getDSLPathPoints3D(bevel, profileWidth, cornerRadius, cornerPartition, sideH - straightHeight, localMatrix);
            for (int i = 0; i < outer.Count - 1; i++)
            {
                createRectangle(inner[i], inner[i + 1], outer[i + 1], outer[i], true, vertices, normals, indices, textures);
            }

            // rand
            int arcSteps = 10;
            double iR = ConvertMMtoLinearUnit(30.8);
            double phi0 = 0.8829179217022325;
            // The arc is walked in arcSteps equal angle steps from 0 to phi0.
            double dphi = phi0 / arcSteps;
            double x2 = 0;
            double y2 = 0;

            for (int i = 1; i <= arcSteps; i++)
            {
                // Points on a circle of radius iR. At i = 0 both offsets are 0, so the first new
                // path joins the previous one without a gap, and at i = arcSteps the angle reaches
                // phi0. x2 widens the first argument while y2 moves the fifth argument down from
                // sideH - straightHeight.
                x2 = iR * (1 - Math.Cos(i * dphi));
                y2 = iR * Math.Sin(i * dphi);
                // The newest path becomes outer and a new inner is computed, so each step adds one
                // band of rectangles between two consecutive paths.
                outer = inner;
                inner = PointFactory.getDSLPathPoints3D(bevel + x2, profileWidth, cornerRadius, cornerPartition, sideH - straightHeight - y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; j++)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }

            // cover
            double iR_cover = ConvertMMtoLinearUnit(3.5);
            double phi0_cover = phi0;
            double dphi_cover = phi0_cover / arcSteps;
            // The second arc starts where the first ended: its first argument continues from bevel
            // + x2, and its fifth from the Y of the last path's first point.
            double xFA0 = bevel + x2;
            double yFA0 = inner[0].Y;
            for (int i = 1; i <= arcSteps; i++)
            {
                // This x2 is 0 at i = 0 and iR_cover·(1 - cos(phi0)) at i = arcSteps, so the small
                // arc also begins without a gap.
                x2 = iR_cover * (Math.Cos(phi0_cover - i * dphi_cover) - Math.Cos(phi0_cover));
                y2 = iR_cover * Math.Sin(i * dphi_cover);
                outer = inner;
                inner = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, yFA0 - y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; ++j)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }
            outer = inner;
            // One last band runs straight out to -sideH, and createCover then closes the final
            // path with false as its orientation.
            inner = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, -sideH, localMatrix);
            for (int i = 0; i < inner.Count - 1; i++)
            {
                createRectangle(inner[i], inner[i + 1], outer[i + 1], outer[i], true, vertices, normals, indices, textures);
            }

            createCover(inner, false, vertices, normals, indices, textures);

            // The upper half restarts from the lower straight edge and sweeps with +y2 instead of
            // -y2. The roles swap here, with inner taking the old path and outer the new one, so
            // in both halves the path with the smaller fifth argument is listed first to
            // createRectangle.
            outer = PointFactory.getDSLPathPoints3D(bevel, profileWidth, cornerRadius, cornerPartition, -sideH + straightHeight, localMatrix);
            iR = ConvertMMtoLinearUnit(30.8);
            for (int i = 1; i <= arcSteps; i++)
            {
                x2 = iR * (1 - Math.Cos(i * dphi));
                y2 = iR * Math.Sin(i * dphi);
                inner = outer;
                outer = PointFactory.getDSLPathPoints3D(bevel + x2, profileWidth, cornerRadius, cornerPartition, -sideH + straightHeight + y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; j++)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }
            // cover
            iR_cover = ConvertMMtoLinearUnit(3.5);
            xFA0 = bevel + x2;
            yFA0 = outer[0].Y;
            for (int i = 1; i <= arcSteps; i++)
            {
                x2 = iR_cover * (Math.Cos(phi0_cover - i * dphi_cover) - Math.Cos(phi0_cover));
                y2 = iR_cover * Math.Sin(i * dphi_cover);
                inner = outer;
                outer = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, yFA0 + y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; j++)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }
            outer = inner;
            inner = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, sideH, localMatrix);
            for (int i = 0; i < outer.Count - 1; i++)
            {
                createRectangle(inner[i], inner[i + 1], outer[i + 1], outer[i], true, vertices, normals, indices, textures);
            }

            // The upper end is closed with true, the opposite of the false used at -sideH.
            createCover(inner, true, vertices, normals, indices, textures);


            // Rueckseite
            localMatrix = new Matrix3D();
            // The added 180° turn about Z negates x and y of every rotated profile point before it
            // is moved to the back end at z = -sideL.
            localMatrix.Rotate(new Quaternion(new Vector3D(0, 1, 0), 90));
            localMatrix.Rotate(new Quaternion(new Vector3D(0, 0, 1), 180));
            localMatrix.Translate(new System.Windows.Media.Media3D.Vector3D(profileWidth / 2, 0, -sideL));
            outer = PointFactory.getDSLPathPoints3D(bevel, profileWidth, cornerRadius, cornerPartition, -sideH + straightHeight, localMatrix);
            inner = PointFactory.getDSLPathPoints3D(bevel, profileWidth, cornerRadius, cornerPartition, sideH - straightHeight, localMatrix);
            for (int i = 0; i < outer.Count - 1; i++)
            {
                createRectangle(inner[i], inner[i + 1], outer[i + 1], outer[i], true, vertices, normals, indices, textures);
            }

            // rand

            iR = ConvertMMtoLinearUnit(30.8);
            for (int i = 1; i <= arcSteps; i++)
            {
                x2 = iR * (1 - Math.Cos(i * dphi));
                y2 = iR * Math.Sin(i * dphi);
                outer = inner;
                inner = PointFactory.getDSLPathPoints3D(bevel + x2, profileWidth, cornerRadius, cornerPartition, sideH - straightHeight - y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; j++)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }
            // cover
            iR_cover = ConvertMMtoLinearUnit(3.5);
            xFA0 = bevel + x2;
            // Negated here, unlike on the front cap, because the back matrix's 180° turn about Z
            // flips the sign of Y.
            yFA0 = -inner[0].Y;
            for (int i = 1; i <= arcSteps; i++)
            {
                x2 = iR_cover * (Math.Cos(phi0_cover - i * dphi_cover) - Math.Cos(phi0_cover));
                y2 = iR_cover * Math.Sin(i * dphi_cover);
                outer = inner;
                inner = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, yFA0 - y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; j++)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }
            outer = inner;
            inner = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, -sideH, localMatrix);
            for (int i = 0; i < inner.Count - 1; i++)
            {
                createRectangle(inner[i], inner[i + 1], outer[i + 1], outer[i], true, vertices, normals, indices, textures);
            }

            // As on the front, the half that ends at -sideH is closed with false, and the half
            // that follows ends at sideH with true.
            createCover(inner, false, vertices, normals, indices, textures);

            // Starts at -sideH + straightHeight, like the front cap's matching step.
            inner = PointFactory.getDSLPathPoints3D(bevel, profileWidth, cornerRadius, cornerPartition, -sideH + straightHeight, localMatrix);
            iR = ConvertMMtoLinearUnit(30.8);
            for (int i = 1; i <= arcSteps; i++)
            {
                x2 = iR * (1 - Math.Cos(i * dphi));
                y2 = iR * Math.Sin(i * dphi);
                outer = inner;
                inner = PointFactory.getDSLPathPoints3D(bevel + x2, profileWidth, cornerRadius, cornerPartition, -sideH + straightHeight + y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; j++)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }
            // cover
            iR_cover = ConvertMMtoLinearUnit(3.5);
            xFA0 = bevel + x2;
            yFA0 = -inner[0].Y;
            for (int i = 1; i <= arcSteps; i++)
            {
                x2 = iR_cover * (Math.Cos(phi0_cover - i * dphi_cover) - Math.Cos(phi0_cover));
                y2 = iR_cover * Math.Sin(i * dphi_cover);
                outer = inner;
                inner = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, yFA0 + y2, localMatrix);
                for (int j = 0; j < outer.Count - 1; j++)
                {
                    createRectangle(inner[j], inner[j + 1], outer[j + 1], outer[j], true, vertices, normals, indices, textures);
                }
            }
            inner = outer;
            outer = PointFactory.getDSLPathPoints3D(xFA0 + x2, profileWidth, cornerRadius, cornerPartition, sideH, localMatrix);
            for (int i = 0; i < outer.Count - 1; i++)
            {
                createRectangle(inner[i], inner[i + 1], outer[i + 1], outer[i], true, vertices, normals, indices, textures);
            }

            createCover(outer, true, vertices, normals, indices, textures);

        }

        protected override System.Windows.Freezable CreateInstanceCore()
        {
            // Freezable creates copies through this method, so it must return the derived type and
            // not the base mesh.
            return new CsbHit2xMesh();
        }
    }
}
