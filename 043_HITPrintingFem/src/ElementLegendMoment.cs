/*
 * Legend entry for bending moment that counts elements and keeps the resisting moment of the most
 * utilized element it has seen, for printing with that utilization.
 */
using SellaVia.Measurement;
using HIT.Contract;

namespace HIT.Printing.Fem
{
    internal sealed class ElementLegendMoment : ElementLegendBase
    {
        private LineMoment m_mRd;
        private double m_Utilization;
        public ElementLegendMoment(IHit2Element element)
            : base(element)
        {
            m_mRd = MeasurementBase<LineMoment, MeasurementUnit<LineMoment>>.Create(element.MRes_to_utiliz_M, LineMoment.kNm_m);
            m_Utilization = element.utiliz_M;
        }
        /// <summary>
        /// Utilization is a fraction and prints as a percentage with two decimals; e.g. 0.8523
        /// prints as 85.23%.
        /// </summary>
        public override string Marking => $"{m_Count}x {Type}   mRd = {m_mRd.ToString(Units.LineMomentUnit,true)}  ({m_Utilization * 100:0.00}%)";
        public override void Add(IHit2Element element)
        {
            base.Add(element);
            // A strictly greater test keeps the earlier element on ties; e.g. after 0.80, another
            // 0.80 leaves mRd unchanged and 0.85 replaces it.
            if (element.utiliz_M > m_Utilization)
            {
                m_mRd.Value = element.MRes_to_utiliz_M;
                m_Utilization = element.utiliz_M;
            }
        }
    }
}
