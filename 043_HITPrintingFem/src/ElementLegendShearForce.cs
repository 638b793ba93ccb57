/*
 * Legend entry for shear force that counts elements and keeps the resisting line load of the most
 * utilized element it has seen, for printing with that utilization.
 */
using SellaVia.Measurement;
using HIT.Contract;

namespace HIT.Printing.Fem
{
    internal sealed class ElementLegendShearForce : ElementLegendBase
    {
        private Lineload m_vRd;
        private double m_Utilization;
        public ElementLegendShearForce(IHit2Element element)
            : base(element)
        {
            m_vRd = MeasurementBase<Lineload, MeasurementUnit<Lineload>>.Create(element.VRes_to_utiliz_V, Lineload.kN_m);
            m_Utilization = element.utiliz_V;
        }
        /// <summary>
        /// Utilization is a fraction and prints as a percentage with two decimals; e.g. 0.5 prints
        /// as 50.00%.
        /// </summary>
        public override string Marking => $"{m_Count}x {Type}   vRd = {m_vRd.ToString(Units.LineloadUnit,true)}  ({m_Utilization * 100:0.00}%)";
        public override void Add(IHit2Element element)
        {
            base.Add(element);
            // A strictly greater test keeps the earlier element on ties; e.g. after 0.60, another
            // 0.60 leaves vRd unchanged and 0.70 replaces it.
            if (element.utiliz_V > m_Utilization)
            {
                m_vRd.Value = element.VRes_to_utiliz_V;
                m_Utilization = element.utiliz_V;
            }
        }
    }
}
