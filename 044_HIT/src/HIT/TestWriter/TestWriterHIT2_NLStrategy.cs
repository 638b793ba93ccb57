/*
 * Builds the text of a test for the "NL HIT2" design code in sb, in the shared Header, Eingabe,
 * Ergebnis order. Load cases 2–3 and 4–6 keep the base output and append a load-train block. The
 * partial safety factors come from the position's PartialSafetyFactor_NL component.
 */
using System;
using HIT.Project;
using SellaVia.Measurement;

namespace HIT.TestWriter
{
    internal class TestWriterHIT2_NLStrategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_NLStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_NLTest");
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

        #region x.2)x.3)
        protected override void LoadsCase2_3()
        {
            // The base output comes first, so the load-train lines follow it in the generated
            // test. The same order applies to cases 4–6.
            base.LoadsCase2_3();
            LoadTrain();
        }
        #endregion

        #region x.4)x.5)x.6)
        protected override void LoadsCase4_6()
        {
            base.LoadsCase4_6();
            LoadTrain();
        }
        #endregion

        protected override void PartialSafetyFactor()
        {
            sb.AppendLine("//Teilsicherheitsbeiwerte");
            // A PartialSafetyFactor_NL must exist on the loads. Otherwise the as-cast is null and
            // the reads below throw.
            var psf = position.Loads.GetComponent<PartialSafetyFactor_NL>() as PartialSafetyFactor_NL;
            sb.AppendLine("PartialSafetyFactor_NL sf = position.Loads.GetComponent<PartialSafetyFactor_NL>() as PartialSafetyFactor_NL;");
            // Lowercasing gives the C# literals true and false.
            sb.AppendLine(string.Format("sf.DefaultValues = {0};", psf.DefaultValues.ToString().ToLower()));
            sb.AppendLine(string.Format("sf.g = {0};", psf.g));
            sb.AppendLine(string.Format("sf.p = {0};", psf.p));
            sb.AppendLine(string.Format("sf.gg = {0};", psf.gg));
            sb.AppendLine(string.Format("sf.mf = {0};", psf.mf));
        }

        /// <summary>
        /// Emits code that fetches the LoadTrain in the test and sets a and l in Linear.mm and q in
        /// Lineload.kN_m, using values read here. The value for a comes from the indexer, while l
        /// and q come from their getters.
        /// </summary>
        private void LoadTrain()
        {
            sb.AppendLine("//Lastzug");
            var load = position.Loads.GetComponent<LoadTrain>() as LoadTrain;
            sb.AppendLine("LoadTrain loadTrain = position.Loads.GetComponent<LoadTrain>() as LoadTrain;");
            sb.AppendLine(string.Format("loadTrain.set_a(Linear.mm, {0});", load[Linear.mm]));
            sb.AppendLine(string.Format("loadTrain.set_l(Linear.mm, {0});", load.get_l(Linear.mm)));
            sb.AppendLine(string.Format("loadTrain.set_q(Lineload.kN_m, {0});", load.get_q(Lineload.kN_m)));
        }
    }
}
