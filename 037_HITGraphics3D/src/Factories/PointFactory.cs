/*
 * Builds point lists for path and tube geometry with the WPF Media3D types. getDSLPathPoints lays
 * out a 2D outline of straight runs joined by two quarter arcs, and its 3D overloads lift that
 * outline into the XZ plane at a fixed Y and then apply a matrix. GetCsbCurveContour samples a
 * half circle that is split around two centres. getCylinderPoints produces one ring of points
 * around each end of a segment and uses Bisector to tilt the rings toward neighbouring segments.
 * All methods are static and share no state.
 */
using System;
using System.Collections.Generic;
using SellaVia.Math;
using System.Windows.Media.Media3D;
using System.Windows;

namespace HIT.Graphics3D.Factories
{
    class PointFactory
    {
        
        /// <summary>
        /// Point order: the origin, (a,0), a quarter arc around (a,r), (a+r,b-r), a quarter arc
        /// around (a,b-r), and then (0,b). The points (a,0) and (0,b) are added only when a exceeds
        /// 0.0001, so a near-zero a does not place (a,0) on top of the origin. With a = 1 and
        /// partition = 4 the list holds 1+1+4+1+4+1 = 12 points.
        /// </summary>
        public static List<PointD> getDSLPathPoints(double a, double b, double r, int partition)
        {
            List<PointD> points = new List<PointD>();

            points.Add(new PointD(0, 0));
            if (a > 0.0001) { points.Add(new PointD(a, 0)); }

            PointD midPoint = new PointD(a, r);
            // Each arc splits PI/2 into partition steps, and the angle passed is cumulative. With
            // partition 3 the angles are PI/6, PI/3 and PI/2, so the last point closes the arc. A
            // partition of 0 adds no arc points.
            double angle = Math.PI / 2 / partition;
            for (int i = 0; i < partition; i++)
            {
                PointD tempPoint = new PointD(a, 0);
                Geo.DrivePoint_RAD(tempPoint, midPoint, angle * (i + 1));
                points.Add(tempPoint);
            }

            // This point ends the straight run. The second arc is driven around (a,b-r) starting
            // from this same point.
            points.Add(new PointD(a + r, b - r));
            midPoint = new PointD(a, b - r);
            for (int i = 0; i < partition; i++)
            {
                PointD tempPoint = new PointD(a + r, b - r);
                Geo.DrivePoint_RAD(tempPoint, midPoint, angle * (i + 1));
                points.Add(tempPoint);
            }

            if (a > 0.0001) { points.Add(new PointD(0, b)); }

            return points;
        }
        public static List<Point3D> getDSLPathPoints3D(double a, double b, double r, int partition, double offsetY)
        {
            return getDSLPathPoints3D(a, b, r, partition, offsetY, new Matrix3D());
        }
        /// <summary>
        /// The 2D X stays X and the 2D Y becomes Z. Each point gets Y = offsetY before transform is
        /// applied. For example, (2,5) with offsetY 1 and the identity matrix gives (2,1,5).
        /// </summary>
        public static List<Point3D> getDSLPathPoints3D(double a, double b, double r, int partition, double offsetY, Matrix3D transform)
        {
            List<PointD> points2D = getDSLPathPoints(a, b, r, partition);

            List<Point3D> points3D = new List<Point3D>();
            for(int i = 0; i < points2D.Count; i++)
            {
                points3D.Add(Point3D.Multiply(new Point3D(points2D[i].X, offsetY, points2D[i].Y), transform));
            }
            return points3D;
        }

        /// <summary>
        /// Samples angles from 0 up to 90-angleStep around m + vCos*l/2, then from 90 up to
        /// 180-angleStep around m - vCos*l/2, in the plane of vCos and vSin. The angle 180 is never
        /// emitted. With angleStep 3 each half gives 30 points, 60 in total.
        /// </summary>
        public static List<Point3D> GetCsbCurveContour(Point3D m, double l, double r, Vector3D vCos, Vector3D vSin, int angleStep = 3)
        {
            // The divisibility check makes the first loop stop exactly one step before 90, so the
            // spacing stays even where the centre switches. An angleStep of 0 makes the integer
            // modulo throw DivideByZeroException.
            if ((90 % angleStep) != 0)
            {
                throw new ArgumentException("Die Mitte der Winkelspanne muss durch die Winkelschrittweite ohne Rest teilbar sein", "angleStep");
            }
            
            List<Point3D> points = new List<Point3D>();

            Vector3D vml = vCos * l / 2;
            Point3D p = m + vml;
            for (int i = 0; i < 90; i+=angleStep)
            {
                Point3D newPt1 =
                    p +
                    vCos * r * Math.Cos(Math.PI / 180 * i) +
                    vSin * r * Math.Sin(Math.PI / 180 * i);
                points.Add(newPt1);
            }

            p = m - vml;
            for (int i = 90; i < 180; i+=angleStep)
            {
                Point3D newPt1 =
                    p +
                    vCos * r * Math.Cos(Math.PI / 180 * i) +
                    vSin * r * Math.Sin(Math.PI / 180 * i);
                points.Add(newPt1);
            }

            return points;

        }

        /// <summary>
        /// Turns the XY part of each vector to (y,-x), dropping Z, normalizes both, and returns
        /// their normalized sum. For example, (1,0,0) and (0,1,0) become (0,-1,0) and (1,0,0),
        /// which gives about (0.707,-0.707,0).
        /// </summary>
        private static Vector3D Bisector(Vector3D v1, Vector3D v2)
        {
            Vector3D v1Tmp = new Vector3D(v1.Y, -v1.X, 0);
            v1Tmp.Normalize();

            Vector3D v2Tmp = new Vector3D(v2.Y, -v2.X, 0);
            v2Tmp.Normalize();

            Vector3D newVec = v1Tmp + v2Tmp;
            newVec.Normalize();
            return newVec;
        }

        public static List<List<Point3D>> getCylinderPoints(Point3D? prePoint, Point3D startPoint, Point3D endPoint, Point3D? postPoint, double radius, int partition)
        {
            return getCylinderPoints(prePoint, startPoint, endPoint, postPoint, radius, radius, partition);
        }
        /// <summary>
        /// Each ring starts from a point offset by a radius-long normal in the XY plane and is
        /// rotated about an axis perpendicular to that normal. With a neighbour the normal comes
        /// from Bisector over both segments. The end ring of one segment and the start ring of the
        /// next therefore get the same normal.
        /// </summary>
        public static List<List<Point3D>> getCylinderPoints(Point3D? prePoint, Point3D startPoint, Point3D endPoint, Point3D? postPoint, double radiusStart, double radiusEnd, int partition)
        {
            Vector3D startVector = new Vector3D(startPoint.X, startPoint.Y, startPoint.Z);
            Vector3D endVector = new Vector3D(endPoint.X, endPoint.Y, endPoint.Z);
            Vector3D mainVector = endVector - startVector;

            Vector3D startNormal;
            if (prePoint == null)
            {
                startNormal = new Vector3D(mainVector.Y, -mainVector.X, 0);
            }
            else
            {
                startNormal = Bisector(new Vector3D(startPoint.X, startPoint.Y, startPoint.Z) - new Vector3D(prePoint.Value.X, prePoint.Value.Y, prePoint.Value.Z), mainVector);
                
            }
            startNormal.Normalize();
            startNormal = startNormal * radiusStart;

            // The axis is the normal turned to (-y,x). It is taken before startNormal is moved
            // onto startPoint, so it stays a pure direction. With no prePoint it runs along the
            // segment's XY direction.
            Vector3D startNormal2 = new Vector3D(startNormal.Y, -startNormal.X, 0);

            startNormal2 = startNormal2 * -1;
            startNormal = startNormal + startVector;
            
            Vector3D endNormal;
            if (postPoint == null)
            {
                endNormal = new Vector3D(mainVector.Y, -mainVector.X, 0);
            }
            else
            {
                endNormal = Bisector(mainVector, (new Vector3D(postPoint.Value.X, postPoint.Value.Y, postPoint.Value.Z) - new Vector3D(endPoint.X, endPoint.Y, endPoint.Z)));
            }
            endNormal.Normalize();
            endNormal = endNormal * radiusEnd;
            Vector3D endNormal2 = new Vector3D(endNormal.Y, -endNormal.X, 0);
            endNormal2 = endNormal2 * -1;
            endNormal = endNormal + endVector;


            // The WPF Quaternion angle is in degrees, so partition 4 gives 90 degrees per step.
            System.Windows.Media.Media3D.Quaternion quaternion = new System.Windows.Media.Media3D.Quaternion(startNormal2, 360d / (float)partition);
            Matrix3D tempRotationX = new Matrix3D();
            tempRotationX.Rotate(quaternion);

            Matrix3D mLast = new Matrix3D();
            List<Point3D> points = new List<Point3D>();
            Vector3D tempVec = new Vector3D(startPoint.X, startPoint.Y, startPoint.Z);
            Matrix3D mT2 = new Matrix3D();
            Matrix3D mT1 = new Matrix3D();
            mT1.Translate(tempVec);
            tempVec = tempVec * (-1);
            mT2.Translate(tempVec);


            Point3D normalStart = new Point3D(startNormal.X, startNormal.Y, startNormal.Z);
            for (int i = 0; i < partition; i++)
            {
                // Point i is turned by i+1 steps, so the last point lands back on the start
                // offset. Matrix3D.Multiply applies its first argument first: move to the origin,
                // rotate, then move back.
                mLast = mLast * tempRotationX;
                // Reihenfolge ist wichtig!!!
                Matrix3D tempMatrix = mT2; //Bring den Startpunkt in den Ursprungs
                tempMatrix = Matrix3D.Multiply(tempMatrix, mLast); // Rotiere um den Ursprungspunkt
                tempMatrix = Matrix3D.Multiply(tempMatrix, mT1); // Verschiebe den Ursprungspunkt auf den Startpunkt

                Point3D multiPoint = Point3D.Multiply(normalStart, tempMatrix); // Multipliziere den Punkt mit dem Ergebnis
                points.Add(multiPoint);
            }

            List<Point3D> endPoints = new List<Point3D>();

            // Nun wird der Rest berechnet
            
            tempVec = new Vector3D(endPoint.X, endPoint.Y, endPoint.Z);
            // Translate and Rotate append to the existing matrix. Without these resets, the end
            // ring would inherit the start translations and the accumulated rotation.
            mT1.SetIdentity();
            mT1.Translate(tempVec);
            tempVec = tempVec * (-1);
            mT2.SetIdentity();
            mT2.Translate(tempVec);
            quaternion= new System.Windows.Media.Media3D.Quaternion(endNormal2, 360d / (float)partition);


            tempRotationX.SetIdentity();
            tempRotationX.Rotate(quaternion);
            mLast.SetIdentity();

            Point3D normalEnd = new Point3D(endNormal.X, endNormal.Y, endNormal.Z);
            for (int i = 0; i < partition; i++)
            {
                mLast = mLast * tempRotationX;
                // Reihenfolge ist wichtig!!!
                Matrix3D tempMatrix = mT2; //Bring den Endpunkt in den Ursprung
                tempMatrix = Matrix3D.Multiply(tempMatrix, mLast); // Rotiere um den Ursprungspunkt
                tempMatrix = Matrix3D.Multiply(tempMatrix, mT1); // Verschiebe den Ursprungspunkt auf den Endpunkt

                Point3D multiPoint = Point3D.Multiply(normalEnd, tempMatrix); // Multipliziere den Punkt mit dem Ergebnis
                endPoints.Add(multiPoint);
            }

            // Index i in both lists is i+1 steps around its own axis.
            return new List<List<Point3D>>() { points, endPoints };
        }

        public static Point3D Middle(Point3D p1, Point3D p2)
        {
            return new Point3D((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, (p1.Z + p2.Z) / 2);
        }

    }
}
