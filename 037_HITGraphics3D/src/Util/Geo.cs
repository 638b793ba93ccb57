/*
 * Static helpers that move, rotate and mirror Point3D values and measure their 2D extent. The
 * rotate and mirror methods build WPF Matrix3D transforms that shift a chosen point to the origin,
 * act there, and shift back. WPF matrices act on row vectors, so Matrix3D.Multiply(A, B) applies A
 * first. Methods taking a ref point or a List change the caller's data in place and return
 * nothing.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.Windows.Media.Media3D;
using System.Drawing;
using System.Windows;

namespace HIT.Graphics3D.Util
{
    internal class Geo
    {
        /// <summary>
        /// 点をZ軸の回りで指定された角度回す
        /// </summary>
        /// <param name="point"></param>
        /// <param name="m"></param>
        /// <param name="angleInDegrees"></param>
        public static void RotationZ(ref Point3D point, Point3D m, double angleInDegrees)
        {
            // Rotates counter-clockwise, in degrees, about a Z-parallel axis through m; Z is
            // untouched. Example: point (2, 1, 0), m (1, 1, 0), 90°: shifted to (1, 0, 0), rotated
            // to (0, 1, 0), shifted back to (1, 2, 0).
            Vector3D moveVec = new Vector3D(m.X, m.Y, m.Z);
            Matrix3D translateMatrix1 = new Matrix3D();
            Matrix3D translateMatrix2 = new Matrix3D();
            translateMatrix2.Translate(moveVec);

            moveVec = moveVec * -1;
            translateMatrix1.Translate(moveVec);
            
            Matrix3D rotateMatrix = new Matrix3D();
            rotateMatrix.Rotate(new Quaternion(new Vector3D(0, 0, 1), angleInDegrees));

            // The order is translate by -m, then rotate, then translate by +m; any other order
            // would rotate about the origin instead of m.
            Matrix3D multipyMatrix = translateMatrix1;
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, rotateMatrix);
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, translateMatrix2);

            point = Point3D.Multiply(point, multipyMatrix);
        }

        /// <summary>
        /// 点を2点を通る直線に対して鏡映する
        /// </summary>
        /// <param name="point"></param>
        /// <param name="mp1"></param>
        /// <param name="mp2"></param>
        public static void Mirror2D(ref Point3D point, Point3D mp1, Point3D mp2)
        {
            // Reflects the point across the line through mp1 and mp2 in the X–Y plane and keeps Z.
            // If mp1 equals mp2, Atan2(0, 0) gives 0, and the mirror line becomes the horizontal
            // line through mp1.
            Vector3D moveVec = new Vector3D(mp1.X, mp1.Y, mp1.Z);
            Matrix3D translateMatrix1 = new Matrix3D();
            Matrix3D translateMatrix2 = new Matrix3D();
            translateMatrix2.Translate(moveVec);

            moveVec = moveVec * -1;
            translateMatrix1.Translate(moveVec);

            double angleInDegrees = Math.Atan2(mp2.Y - mp1.Y, mp2.X - mp1.X) * 180 / Math.PI;

            //沿いまでに回す行列
            Matrix3D rotateMatrix1 = new Matrix3D();
            rotateMatrix1.Rotate(new Quaternion(new Vector3D(0, 0, 1), -angleInDegrees));

            //対象
            Matrix3D rotateMatrix2 = new Matrix3D();
            rotateMatrix2.Rotate(new Quaternion(new Vector3D(0, 0, 1), angleInDegrees));

            Matrix3D rotateMatrix3 = new Matrix3D();
            // Rotating by -angle lays the mirror line on the X axis, where flipping Y (M22 = -1)
            // is the reflection. Rotating by +angle and translating back then restores the frame.
            rotateMatrix3.M22 = -1;

            // Example: mp1 (0, 0), mp2 (1, 1), point (1, 0): the angle is 45°. The point rotates
            // to (0.707, -0.707), flips to (0.707, 0.707) and rotates back to (0, 1), its
            // reflection across y = x.
            Matrix3D multipyMatrix = translateMatrix1;
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, rotateMatrix1);
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, rotateMatrix3);
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, rotateMatrix2);
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, translateMatrix2);

            point = Point3D.Multiply(point, multipyMatrix);
        }

        /// <summary>
        /// Uses the same transform as the single-point Mirror2D, built once and applied to every
        /// element. Each result is written back into the list because Point3D is a struct.
        /// </summary>
        public static void Mirror2D(List<Point3D> points, Point3D mp1, Point3D mp2)
        {
            Vector3D moveVec = new Vector3D(mp1.X, mp1.Y, mp1.Z);
            Matrix3D translateMatrix1 = new Matrix3D();
            Matrix3D translateMatrix2 = new Matrix3D();
            translateMatrix2.Translate(moveVec);

            moveVec = moveVec * -1;
            translateMatrix1.Translate(moveVec);

            double angleInDegrees = Math.Atan2(mp2.Y - mp1.Y, mp2.X - mp1.X) * 180 / Math.PI;

            //沿いまでに回す行列
            Matrix3D rotateMatrix1 = new Matrix3D();
            rotateMatrix1.Rotate(new Quaternion(new Vector3D(0, 0, 1), -angleInDegrees));

            //対象
            Matrix3D rotateMatrix2 = new Matrix3D();
            rotateMatrix2.Rotate(new Quaternion(new Vector3D(0, 0, 1), angleInDegrees));

            Matrix3D rotateMatrix3 = new Matrix3D();
            rotateMatrix3.M22 = -1;

            Matrix3D multipyMatrix = translateMatrix1;
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, rotateMatrix1);
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, rotateMatrix3);
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, rotateMatrix2);
            multipyMatrix = Matrix3D.Multiply(multipyMatrix, translateMatrix2);

            for (int i = 0; i < points.Count; i++)
            {
                points[i] = Point3D.Multiply(points[i], multipyMatrix);
            }
        }

        /// <summary>
        /// 点を移動する
        /// </summary>
        /// <param name="point"></param>
        /// <param name="dx"></param>
        /// <param name="dy"></param>
        /// <param name="dz"></param>
        public static void Translate(ref Point3D point, double dx, double dy, double dz)
        {
            point.X += dx;
            point.Y += dy;
            point.Z += dz;
        }

        /// <summary>
        /// 点列を移動する
        /// </summary>
        /// <param name="points"></param>
        /// <param name="dx"></param>
        /// <param name="dy"></param>
        /// <param name="dz"></param>
        public static void Translate(List<Point3D> points, double dx, double dy, double dz)
        {
            for (int i = 0; i < points.Count; i++)
            {
                // Point3D is a struct, so the element is copied, changed and stored back;
                // assigning to points[i].X directly would not compile.
                Point3D point = points[i];

                point.X += dx;
                point.Y += dy;
                point.Z += dz;

                points[i] = point;
            }
        }

        /// <summary>
        /// 点列の外接矩形
        /// </summary>
        /// <param name="points"></param>
        /// <returns></returns>
        public static System.Drawing.RectangleF GetBounds2D(List<Point3D> points)
        {
            // Uses only X and Y, narrowed to float. A null or empty list returns the all-zero
            // RectangleF, and one point gives a zero-size rectangle at that point. Example: (1, 4)
            // and (3, 2) give X 1, Y 2, Width 2, Height 2.
            RectangleF result = new RectangleF();

            PointF min = new PointF();
            PointF max = new PointF();

            if (points != null && points.Count > 0)
            {
                min.X = (float)points[0].X;
                min.Y = (float)points[0].Y;
                max.X = (float)points[0].X;
                max.Y = (float)points[0].Y;

                for (int i = 1; i < points.Count; i++)
                {
                    min.X = Math.Min(min.X, (float)points[i].X);
                    min.Y = Math.Min(min.Y, (float)points[i].Y);
                    max.X = Math.Max(max.X, (float)points[i].X);
                    max.Y = Math.Max(max.Y, (float)points[i].Y);
                }

                result.X = min.X;
                result.Y = min.Y;
                result.Width = max.X - min.X;
                result.Height = max.Y - min.Y;
            }

            return result;
        }
    }
}
