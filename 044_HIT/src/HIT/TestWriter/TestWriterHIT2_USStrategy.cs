/*
 * Builds the text of a test for the "US HIT2" design code in sb, in the shared Header, Eingabe,
 * Ergebnis order. Load cases 2–3 and 4–6 keep the base output and append a snow-load block. The
 * partial safety factors, including Snow, come from the position's PartialSafetyFactor_US
 * component.
 */
using System;
using SellaVia.Measurement;
using HIT.Project;

namespace HIT.TestWriter
{
    public class TestWriterHIT2_USStrategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_USStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_USTest");
            sb.AppendLine("#region Eingabe");
            sb.AppendLine();
            Material();
            Geometry();
            CreateCaseSpecificInput();
            sb.AppendLine();
            sb.AppendLine("#endregion");
            sb.AppendLine();
            sb.AppendLine("#region Ergebnis");
            sb.AppendLine();
            Calculation();
            sb.AppendLine();
            sb.AppendLine("#endregion");
            sb.AppendLine("}");
        }

        protected override void PartialSafetyFactor()
        {
            sb.AppendLine("//Teilsicherheitsbeiwerte");
            // A PartialSafetyFactor_US must exist on the loads. Otherwise the as-cast yields null
            // and the reads below throw.
            var psf = position.Loads.GetComponent<PartialSafetyFactor_US>() as PartialSafetyFactor_US;
            sb.AppendLine("PartialSafetyFactor_US sf = position.Loads.GetComponent<PartialSafetyFactor_US>() as PartialSafetyFactor_US;");
            sb.AppendLine(string.Format("sf.DefaultValues = {0};", psf.DefaultValues.ToString().ToLower()));
            sb.AppendLine(string.Format("sf.g = {0};", psf.g));
            sb.AppendLine(string.Format("sf.p = {0};", psf.p));
            sb.AppendLine(string.Format("sf.Snow = {0};", psf.Snow));
        }
        
        protected override void LoadsCase2_3()
        {
            // Base output is written first, so the snow-load lines follow it.
            base.LoadsCase2_3();
            SnowLoad();
        }

        protected override void LoadsCase4_6()
        {
            base.LoadsCase4_6();
            SnowLoad();
        }

        /// <summary>
        /// Emits code that fetches the SnowLoad in the test and sets s0 in Distributedload.kN_m2.
        /// The value is read here through the component's indexer in the same unit. A missing
        /// SnowLoad makes the as-cast null and the indexer access throws.
        /// </summary>
        private void SnowLoad()
        {
            sb.AppendLine("//Schneelast");
            var load = position.Loads.GetComponent<SnowLoad>() as SnowLoad;
            sb.AppendLine("SnowLoad snowLoad = position.Loads.GetComponent<SnowLoad>() as SnowLoad;");
            sb.AppendLine(string.Format("snowLoad.set_s0(Distributedload.kN_m2, {0});", load[Distributedload.kN_m2]));
        }

    }
}
