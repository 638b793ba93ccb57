/*
 * Derives a combined shear and moment resistance for an assignment under a design shear and design
 * moments. It compares the load's moment-to-shear ratio with that of section B4. Interpolate makes
 * this choice once for the positive moment and once for the negative moment, using
 * InterpolateCase1 when the load ratio is steeper and InterpolateCase2 otherwise. The returned
 * shear is the smaller of the two sides' values.
 */
namespace HIT.Data
{
    using HIT.Contract;
    using HIT.Data.Models.Resistance.SC;
    using System;

    public sealed class ScResistanceSectionInterpolationFactory
    {
        public ScResistanceSectionInterpolationFactory()
        {
        }

        public IHitScResistanceSection Interpolate(ResistanceAssignment assignment, double ved, double med_plus, double med_minus)
        {
            // Clamping keeps the ratio divisions below finite when the shear is zero or negative,
            // so a ved of 0 becomes 1e-10.
            ved = Math.Max(1e-10, ved);

            double vrd = ved;

            // Example: med_plus 20 and ved 10 give a ratio of 2, while B4 with Mrd_Plus 30 and Vrd
            // 20 gives 1.5. Since 2 exceeds 1.5, Case1 is taken.
            var x_plus = Math.Abs(med_plus) / ved;
            var y_plus_b4 = Math.Abs(assignment.SectionB4.Mrd_Plus) / assignment.SectionB4.Vrd;

            double mrd_plus;
            if (x_plus > y_plus_b4)
            {
                var tuple = InterpolateCase1(ved, med_plus, assignment.SectionA.Vrd, assignment.SectionA.Mrd_Plus, assignment.SectionB4.Mrd_Plus);
                vrd = tuple.Item1;
                mrd_plus = tuple.Item2;
            }
            else
            {
                var tuple = InterpolateCase2(ved, med_plus, assignment.SectionA.Vrd, assignment.SectionA.Mrd_Plus, assignment.SectionB4.Mrd_Plus);
                // Case2's first item is also SectionA.Vrd, so reading it directly gives the same
                // value.
                vrd = assignment.SectionA.Vrd;
                mrd_plus = tuple.Item2;
            }

            var x_minus = Math.Abs(med_minus) / ved;
            y_plus_b4 = Math.Abs(assignment.SectionB4.Mrd_Minus) / assignment.SectionB4.Vrd;

            double mrd_minus;
            if (x_minus > y_plus_b4)
            {
                var tuple = InterpolateCase1(ved, med_minus, assignment.SectionA.Vrd, assignment.SectionA.Mrd_Minus, assignment.SectionB4.Mrd_Minus);
                // Taking the minimum with the plus-side shear makes the result hold for both
                // moment directions.
                vrd = Math.Min(vrd, tuple.Item1);
                // The sign is flipped so the minus-side moment comes back negative. The else
                // branch returns B4's Mrd_Minus as stored.
                mrd_minus = -tuple.Item2;
            }
            else
            {
                var tuple = InterpolateCase2(ved, med_minus, assignment.SectionA.Vrd, assignment.SectionA.Mrd_Minus, assignment.SectionB4.Mrd_Minus);
                vrd = Math.Min(vrd, assignment.SectionA.Vrd);
                mrd_minus = tuple.Item2;
            }

            return new ResistanceSection { Vrd = vrd, Mrd_Minus = mrd_minus, Mrd_Plus = mrd_plus };
        }

        /// <summary>
        /// Treats resistance as the line through (0, |mRd_AA|) and (vRd_AA, |mRd_B4|), with slope
        /// delta_vRd, and intersects it with the load ray M = (|med|/ved)·V. Example: vRd_AA 10,
        /// mRd_AA 5 and mRd_B4 15 give a delta of 1. A ratio of 3 then gives maxV = 5/(3−1) = 2.5
        /// and maxM = 5·3/2 = 7.5.
        /// </summary>
        private Tuple<double, double> InterpolateCase1(double ved, double med, double vRd_AA, double mRd_AA, double mRd_B4)
        {
            var delta_vRd = (Math.Abs(mRd_B4) - Math.Abs(mRd_AA)) / vRd_AA;

            var absMed = Math.Abs(med);

            var absmRd = Math.Abs(mRd_AA);

            var maxV = absmRd / (absMed/ved - delta_vRd);

            var maxM = absmRd*(absMed/ved)/(absMed/ved - delta_vRd);

            return new Tuple<double, double>(maxV, maxM);
        }

        /// <summary>
        /// Returns section A's shear and B4's moment unchanged; ved and med are not used.
        /// </summary>
        private Tuple<double, double> InterpolateCase2(double ved, double med, double vRd_AA, double mRd_AA, double mRd_B4)
        {
            var maxV = vRd_AA;
            var maxM = mRd_B4;

            return new Tuple<double, double>(maxV, maxM);
        }
    }
}
