/*
 * Turns a reinforcement bar, given as a chain of straight and arc parts, into a closed outline of
 * 2D points whose width is the bar diameter. GetContour walks the parts forward from a start point
 * offset half a diameter from the origin and adds a cap of one diameter after the last part. It
 * then walks the same parts in reverse with the way-back flag, so the return side runs parallel to
 * the first. GetStartPoint, GetNextPointFromBarPartStraigh and GetNextPointsFromBarPartArc each
 * take the current point and return where the outline moves next, so every step depends on the
 * point produced by the one before.
 */
using System.Collections.Generic;
using System.Linq;

using SellaVia.Math;

using HIT.Data.Graphic.Sc;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{

    internal class ReinforcementFactory
    {
        public ReinforcementFactory()
        {
        }
        #region Methods

        /// <summary>
        /// Requires at least one part, since First() throws on an empty BarParts. Parts that are
        /// neither straight nor arc add no points.
        /// </summary>
        public static List<Vector2D> GetContour(IScReinforcementBar bar)
        {
            List<Vector2D> points = new List<Vector2D>();

            Vector2D nextPoint = GetStartPoint(bar.BarParts.First());
            points.Add(nextPoint);

            foreach (var item in bar.BarParts)
            {
                #region Way 
                if (item is IScReinforcementBarPartStraight)
                {
                    IScReinforcementBarPartStraight obj = item as IScReinforcementBarPartStraight;
                    Vector2D nextPoint0 = GetNextPointFromBarPartStraigh(obj, nextPoint);
                    points.Add(nextPoint0);
                    nextPoint = nextPoint0;

                    // The cap is added only after the last part, so the outward and return paths
                    // join at the far end. The return pass starts wherever this cap leaves
                    // nextPoint.
                    if (item == bar.BarParts.Last())
                    {
                        // Uses the two most recent points, the segment just drawn, so the cap
                        // direction follows that segment's orientation. The step is scaled by the
                        // part's diameter.
                        Vector2D endStep = (points[points.Count - 2] - nextPoint).Normal;
                        endStep *= item.Diameter;
                        nextPoint += endStep;
                        points.Add(nextPoint);
                    }

                    continue;
                }
                if (item is IScReinforcementBarPartArc)
                {
                    IScReinforcementBarPartArc obj = item as IScReinforcementBarPartArc;
                    List<Vector2D> nextPoints = GetNextPointsFromBarPartArc(obj, nextPoint, out Vector2D midPoint);
                    points.AddRange(nextPoints);
                    nextPoint = points.Last();

                    if (item == bar.BarParts.Last())
                    {
                        // midPoint is the pivot the arc was rotated around, so stepping toward it
                        // by one diameter crosses to the other side of the bar.
                        Vector2D endStep = (midPoint - nextPoint);
                        endStep.Normalize();
                        endStep *= item.Diameter;
                        nextPoint += endStep;
                        points.Add(nextPoint);
                    }

                    continue;
                }
                #endregion

            }

            // A reversed copy is walked, so bar.BarParts keeps its order. No cap is added on the
            // way back.
            List<IScReinforcmentBarPart> clone = new List<IScReinforcmentBarPart>(bar.BarParts);
            clone.Reverse();
            foreach (var item in clone)
            {
                #region WayBack
                if (item is IScReinforcementBarPartStraight)
                {
                    Vector2D nextPoint0 = GetNextPointFromBarPartStraigh(item as IScReinforcementBarPartStraight, nextPoint, true);
                    points.Add(nextPoint0);
                    nextPoint = nextPoint0;
                    continue;

                }
                if (item is IScReinforcementBarPartArc)
                {
                    List<Vector2D> nextPoints = GetNextPointsFromBarPartArc(item as IScReinforcementBarPartArc, nextPoint, out Vector2D midPoint, true);
                    points.AddRange(nextPoints);
                    nextPoint = points.Last();
                    continue;
                }
                #endregion

            }

            return points;
        }

        /// <summary>
        /// Applies the bar overload's forward, cap and back sequence to a single part. A part that
        /// is neither straight nor arc yields only the start point.
        /// </summary>
        public static List<Vector2D> GetContour(IScReinforcmentBarPart part)
        {
            List<Vector2D> points = new List<Vector2D>();

            Vector2D nextPoint = GetStartPoint(part);
            points.Add(nextPoint);

            if (part is IScReinforcementBarPartStraight)
            {
                IScReinforcementBarPartStraight obj = part as IScReinforcementBarPartStraight;
                Vector2D nextPoint0 = GetNextPointFromBarPartStraigh(obj, nextPoint);
                points.Add(nextPoint0);
                nextPoint = nextPoint0;
                Vector2D endStep = (points[points.Count - 2] - nextPoint).Normal;
                endStep *= part.Diameter;
                nextPoint += endStep;
                points.Add(nextPoint);
                
            }
            else if (part is IScReinforcementBarPartArc)
            {
                IScReinforcementBarPartArc obj = part as IScReinforcementBarPartArc;
                List<Vector2D> nextPoints = GetNextPointsFromBarPartArc(obj, nextPoint, out Vector2D midPoint);
                points.AddRange(nextPoints);
                nextPoint = points.Last();
                Vector2D endStep = (midPoint - nextPoint);
                endStep.Normalize();
                endStep *= part.Diameter;
                nextPoint += endStep;
                points.Add(nextPoint);

            }
            if (part is IScReinforcementBarPartStraight)
            {
                Vector2D nextPoint0 = GetNextPointFromBarPartStraigh(part as IScReinforcementBarPartStraight, nextPoint, true);
                points.Add(nextPoint0);
                nextPoint = nextPoint0;

            }
            else if (part is IScReinforcementBarPartArc)
            {
                List<Vector2D> nextPoints = GetNextPointsFromBarPartArc(part as IScReinforcementBarPartArc, nextPoint, out Vector2D midPoint, true);
                points.AddRange(nextPoints);
                nextPoint = points.Last();
            }

            return points;
        }

        /// <summary>
        /// Offsets from the origin by half the diameter. For a straight part the offset is (0,-1)
        /// rotated by the direction angle, which is perpendicular to it; for an arc it points
        /// toward (Mx,My). Example: direction angle 0 and diameter 10 give (0,-5). Any other part
        /// type returns the origin.
        /// </summary>
        private static Vector2D GetStartPoint(IScReinforcmentBarPart part0)
        {
            Vector2D point = new Vector2D();
            if ((part0 is IScReinforcementBarPartStraight))
            {
                
                Vector2D norm = new Vector2D(0, -1);
                var part = part0 as IScReinforcementBarPartStraight;
                norm.Rotate(part.Direction.Angle);
                norm *= part.Diameter / 2;
                point += norm;
                
            }
            else if ((part0 is IScReinforcementBarPartArc))
            {
                var part = part0 as IScReinforcementBarPartArc;

                Vector2D norm = new Vector2D(part.Mx, part.My) - point;
                norm.Normalize();
                norm *= part.Diameter / 2;
                point += norm;
            }
            return point;
        }

        /// <summary>
        /// Moves by Direction times Length, reversed on the way back. Example: direction (1,0) and
        /// length 100 from (0,-5) give (100,-5), or (-100,-5) on the way back.
        /// </summary>
        private static Vector2D GetNextPointFromBarPartStraigh(IScReinforcementBarPartStraight line, Vector2D lastPoint, bool isWayBack = false)
        {
            Vector2D delta = new Vector2D(line.Direction);

            if (isWayBack) delta *= -1;
            delta *= line.Length;
            lastPoint += delta;
            return lastPoint;
        }

        /// <summary>
        /// Approximates the arc with chords of at most 10 degrees by repeatedly rotating the
        /// current point around a pivot. The returned list does not include lastPoint itself, and
        /// midPoint reports the pivot.
        /// </summary>
        private static List<Vector2D> GetNextPointsFromBarPartArc(IScReinforcementBarPartArc arc, Vector2D lastPoint, out Vector2D midPoint, bool isWayBack = false)
        {
            List<Vector2D> points = new List<Vector2D>();
            Vector2D start = new Vector2D(1.0, 0.0);
            start.Rotate(arc.ArcStart % 360);
            Vector2D end = new Vector2D(1.0, 0.0);
            end.Rotate(arc.ArcEnd % 360);

            double arcAngle;
            // Both unit vectors are rotated so the arc's beginning sits at angle 0: ArcEnd for
            // clockwise, ArcStart otherwise. The other vector's angle then equals the swept angle,
            // from 0 up to 360.
            if (arc.Rotation == EMathDirection.CW)
            {
                double angleCorrection = -end.Direction.AngleMod360;
                start.Rotate(angleCorrection);
                end.Rotate(angleCorrection);
                arcAngle = start.Direction.AngleMod360;

            }
            else
            {
                double angleCorrection = -start.Direction.AngleMod360;
                start.Rotate(angleCorrection);
                end.Rotate(angleCorrection);
                arcAngle = end.Direction.AngleMod360;
            }
            // Example: ArcStart 0 and ArcEnd 90 counter-clockwise give arcAngle 90, step 9 and
            // stepAngle 10. Clockwise and the way back each flip the sign. A zero sweep gives step
            // 0, so the loop adds no points.
            int step = SellaVia.Math.MathPlus.RoundUp<int>(arcAngle / 10.0);
            double stepAngle = arcAngle / step;
            if (arc.Rotation == EMathDirection.CW)
            {
                stepAngle *= -1;
            }
            if (isWayBack)
            {
                stepAngle *= -1;
            }

            // Half a diameter, negated for clockwise forward or counter-clockwise back, so the
            // side of the bar being traced decides whether the pivot is pushed along (Mx,My) or
            // against it.
            double radiusSetp = arc.Diameter / 2;
            if ((arc.Rotation == EMathDirection.CW && !isWayBack) || (arc.Rotation == EMathDirection.CCW && isWayBack))
            {
                radiusSetp *= -1;
            }

            Vector2D center = new Vector2D(arc.Mx, arc.My);

            // The pivot is shifted by lastPoint plus the difference between a vector of the
            // pivot's length at angle ArcEnd and that vector rotated by the sweep against the
            // arc's direction.
            if (isWayBack)
            {
                double wayBackAngle = arcAngle;
                if (arc.Rotation == EMathDirection.CW)
                {
                    wayBackAngle *= -1;
                }
                wayBackAngle *= -1;
                center *= (center.Length + radiusSetp) / center.Length;
                Vector2D circleCenter = new Vector2D(center.Length, 0.0);
                circleCenter.Rotate(arc.ArcEnd % 360);
                Vector2D centerSetp = new Vector2D(circleCenter);
                centerSetp.Rotate(wayBackAngle);
                centerSetp -= circleCenter;
                centerSetp += lastPoint;
                center += centerSetp;
            }
            else
            {
                // Forward pass: the pivot is (Mx,My), lengthened by radiusSetp along itself, taken
                // relative to the current point.
                center *= (center.Length + radiusSetp) / center.Length;
                center += lastPoint;
            }

            // Each iteration rotates the previous result, so over step iterations the point sweeps
            // the whole arcAngle.
            for (int i = 0; i < step; i++)
            {
                Vector2D rotated = new Vector2D(lastPoint);
                rotated.RotateAt(stepAngle, center);
                lastPoint = rotated;
                points.Add(lastPoint);

            }
            midPoint = center;

            return points;

        }
        #endregion

    }
}
