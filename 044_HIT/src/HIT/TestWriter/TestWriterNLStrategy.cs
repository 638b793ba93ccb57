/*
 * Produces the C# source of an NL unit test by appending lines to the inherited builder sb. Values
 * are read from the current position, so the emitted statements rebuild that state in the test.
 * CreateText fixes the layout: a header, an input region from material, geometry and case input,
 * then a result region from the calculation. The overrides below supply the NL-specific parts,
 * chiefly the partial safety factors and a load train added after the base output of load cases
 * 2–3 and 4–6.
 */
using SellaVia.Common;
using SellaVia.Measurement;
using HIT.Project;
using System;

namespace HIT.TestWriter
{
    // =========================================================================================================
    /// <summary>
    /// Definiert das Verhalten für die Erzeugung von Testcode für XTension-Unit-Test
    /// </summary>
    // ---------------------------------------------------------------------------------------------------------
    internal class TestWriterNLStrategy : TestWriterStrategyBase
    {
        // ---------------------------------------------------------------------------------------------------------
        #region Constructors

        public TestWriterNLStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        #endregion Constructors

        // ---------------------------------------------------------------------------------------------------------
        protected override void CreateText()
        {
            // NLTest is passed to Header; apart from this string, the PL and SIA writers build
            // CreateText the same way.
            Header("NLTest");

            sb.AppendLine("#region Eingabe");
            sb.AppendLine();
            // Material, geometry and case input go into the Eingabe region in this order, so the
            // generated test has set them up before the Ergebnis region runs the calculation.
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
            // Nothing in this method opens a brace, so this one closes a block opened earlier in
            // the emitted text.
            sb.AppendLine("}");
        }


        // ---------------------------------------------------------------------------------------------------------

        protected override void CommonCase1_1()
        {
        }

        // ---------------------------------------------------------------------------------------------------------

        protected override void CommonCase1_2()
        {
        }

        // ---------------------------------------------------------------------------------------------------------

        protected override void LoadsCase1_1()
        {
            // Load cases 1.1 and 1.2 both emit moment and shear force loads, while their
            // common-input hooks write nothing.
            LoadsMomentShearForce();
        }

        // ---------------------------------------------------------------------------------------------------------

        protected override void LoadsCase1_2()
        {
            LoadsMomentShearForce();
        }

        // ---------------------------------------------------------------------------------------------------------
        protected override void CommonCase2()
        {
            SpringConstant();
        }

        // ---------------------------------------------------------------------------------------------------------

        protected override void LoadsCase2_3()
        {
            // The base output comes first, so the load-train lines follow it in the generated
            // test.
            base.LoadsCase2_3();
            LoadTrain();
        }

        // ---------------------------------------------------------------------------------------------------------

        protected override void LoadsCase4_6()
        {
            base.LoadsCase4_6();
            LoadTrain();
        }


        // ---------------------------------------------------------------------------------------------------------

        protected override void PartialSafetyFactor()
        {
            sb.AppendLine("//Teilsicherheitsbeiwerte");
            // The component must exist in Loads; otherwise the as cast gives null and the first
            // member access below throws.
            var sf = position.Loads.GetComponent<PartialSafetyFactor_NL>() as PartialSafetyFactor_NL;
            // The generated test fetches the same component and then gets each value read here as
            // a literal assignment.
            sb.AppendLine("PartialSafetyFactor_NL sf = position.Loads.GetComponent<PartialSafetyFactor_NL>() as PartialSafetyFactor_NL;");
            // Lower-casing turns a Boolean's True or False text into the C# keywords true or
            // false.
            sb.AppendLine($"sf.DefaultValues = {sf.DefaultValues.ToString().ToLower()};");
            // GetTest has switched the thread to the invariant culture, so the values come out with
            // a decimal point and the generated code compiles.
            sb.AppendLine($"sf.g = {sf.g};");
            sb.AppendLine($"sf.p = {sf.p};");
            sb.AppendLine($"sf.gg = {sf.gg};");
            sb.AppendLine($"sf.mf = {sf.mf};");
        }


        // ---------------------------------------------------------------------------------------------------------
        private void LoadTrain()
        {
            sb.AppendLine("//Lastzug");
            var lt = position.Loads.GetComponent<LoadTrain>() as LoadTrain;
            sb.AppendLine("LoadTrain loadTrain = position.Loads.GetComponent<LoadTrain>() as LoadTrain;");
            // Each value is read and written back in the same unit, so it round-trips without
            // conversion; for a length of 1500 mm the next line emits loadTrain.set_l(Linear.mm,
            // 1500);.
            sb.AppendLine($"loadTrain.set_a(Linear.mm, {lt[Linear.mm]});");
            sb.AppendLine($"loadTrain.set_l(Linear.mm, {lt.get_l(Linear.mm)});");
            sb.AppendLine($"loadTrain.set_q(Lineload.kN_m, {lt.get_q(Lineload.kN_m)});");
        }
    }
}
