/*
 * Produces the C# source of a PL unit test by appending lines to the inherited builder sb. Values
 * come from the current position, so the generated statements rebuild its state. CreateText lays
 * out a header, an input region from material, geometry and case input, and a result region from
 * the calculation. The hook overrides add moment and shear loads, a spring constant and the PL
 * partial safety factors.
 */
using SellaVia.Common;
using HIT.Project;
using System;

namespace HIT.TestWriter
{
    // =========================================================================================================
    /// <summary>
    /// Definiert das Verhalten für die Erzeugung von Testcode für XTension-Unit-Test
    /// </summary>
    // ---------------------------------------------------------------------------------------------------------
    internal class TestWriterPLStrategy : TestWriterStrategyBase
    {
        // ---------------------------------------------------------------------------------------------------------
        #region Constructors

        public TestWriterPLStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        #endregion Constructors

        // ---------------------------------------------------------------------------------------------------------
        protected override void CreateText()
        {
            Header("PLTest");

            // Input is emitted before the result region, so the generated test has set up
            // material, geometry and case data before the calculation output.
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
            // No brace is opened in this method; this one closes a block begun earlier in the
            // emitted text.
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
            // For case 2, the common input consists of the spring constant alone.
            SpringConstant();
        }

        // ---------------------------------------------------------------------------------------------------------

        protected override void PartialSafetyFactor()
        {
            sb.AppendLine("//Teilsicherheitsbeiwerte");
            // The component must be present in Loads; otherwise the as cast gives null and reading
            // DefaultValues throws.
            var sf = position.Loads.GetComponent<PartialSafetyFactor_PL>() as PartialSafetyFactor_PL;
            // The emitted statement fetches the same component again in the generated test, which
            // then receives each value read here as a literal.
            sb.AppendLine("PartialSafetyFactor_PL sf = position.Loads.GetComponent<PartialSafetyFactor_PL>() as PartialSafetyFactor_PL;");
            // ToLower turns a Boolean's True or False text into the C# keywords true or false.
            sb.AppendLine($"sf.DefaultValues = {sf.DefaultValues.ToString().ToLower()};");
            // GetTest has switched the thread to the invariant culture, so the emitted code uses a
            // decimal point.
            sb.AppendLine($"sf.Balustrade = {sf.Balustrade};");
            sb.AppendLine($"sf.Cover = {sf.Cover};");
            sb.AppendLine($"sf.ExLineLoads = {sf.ExLineLoads};");
            sb.AppendLine($"sf.gSlab = {sf.gSlab};");
            sb.AppendLine($"sf.mR = {sf.mR};");
            sb.AppendLine($"sf.pSlab = {sf.pSlab};");
        }
    }
}
