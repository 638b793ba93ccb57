/*
 * Converts FEM bearings into the printing model. Each bearing becomes a FeBearing whose nodes take
 * their positions from the shared FiniteElemente instance and their forces from the bearing's
 * combination value lists. The point-bearing flag comes from the bearing type, while the node
 * branch tests for zero length, so the two are decided separately.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using SellaVia.FEM;
using SellaVia.Measurement;

namespace HIT.Printing.Fem
{
    public static class FemExtensions
    {
        /// <summary>
        /// ToList runs the lazy node conversion at once, so later enumerations of Nodes reuse the
        /// same objects.
        /// </summary>
        public static IFeBearing Convert(this FemBearing bearing) => new FeBearing
        {
            Nodes = bearing.ConvertNodes().ToList(),
            IsCase3PointBearing = bearing.TYP == FemBearing.eTypeLager.Punktlager
        };

        /// <summary>
        /// Lazy: each enumeration converts again and produces new FeBearing objects.
        /// </summary>
        public static IEnumerable<IFeBearing> Convert(this IEnumerable<FemBearing> bearings)
        {
            foreach (var b in bearings)
            {
                yield return b.Convert();
            }
        }

        private static IEnumerable<IFeBearingNode> ConvertNodes(this FemBearing bearing)
        {
            for (var i = 0; i < bearing.Count; i++)
            {
                // The node number lookup is 1-based, while get_Note below takes the 0-based index
                // i.
                var knotenNummer = bearing.get_KnotenNr(i + 1);
                var knoten = FiniteElemente.GetInstance().Knoten(knotenNummer);
                IMinMax<Lineload> shearForcePerMeter = default;
                IMinMax<LineMoment> momentForcePerMeter = default;
                IMinMax<Pointload> shearForce = default;
                IMinMax<PointMoment> momentForce = default;
                // Zero length selects point values in kN and kNm; any other length selects
                // per-meter values in kN/m and kNm/m.
                if (bearing.l == 0d) // Punktlager
                {
                    var f2 = bearing.CombinationValueList["Vz"].Ex.get_Note(i);
                    shearForce = MinMax.Create(f2.Min, f2.Max, Pointload.kN);
                    f2 = bearing.CombinationValueList["M"].Ex.get_Note(i);
                    momentForce = MinMax.Create(f2.Min, f2.Max, PointMoment.kNm);
                }
                else
                {
                    var f = bearing.CombinationValueList["Vz_m"].Ex.get_Note(i);
                    shearForcePerMeter = MinMax.Create(f.Min, f.Max, Lineload.kN_m);
                    f = bearing.CombinationValueList["M_m"].Ex.get_Note(i);
                    momentForcePerMeter = MinMax.Create(f.Min, f.Max, LineMoment.kNm_m);

                }
                yield return new FeBearingNode
                {
                    Position = new PointF { X = (float)knoten.X, Y = (float)knoten.Y },
                    ShearForce = shearForce,
                    ShearForcePerMeter = shearForcePerMeter,
                    MomentForce = momentForce,
                    MomentForcePerMeter = momentForcePerMeter
                };
            }
        }
    }
}
