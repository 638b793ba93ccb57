/*
 * Produces the C# source of an SIA 262 unit test by appending lines to the inherited builder sb.
 * Values are read from the current position, so the emitted code recreates it. CreateText writes
 * the header, an input region from material, geometry and case input, and a result region from the
 * calculation, in that fixed order. The overrides supply moment and shear loads, a spring constant
 * and the two SIA partial safety factors g and p.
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
    internal class TestWriterSIA_262Strategy : TestWriterStrategyBase
    {
        // ---------------------------------------------------------------------------------------------------------
        #region Constructors

        public TestWriterSIA_262Strategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        #endregion Constructors

        // ---------------------------------------------------------------------------------------------------------
        protected override void CreateText()
        {
            Header("SIA_262Test");

            sb.AppendLine("#region Eingabe");
            sb.AppendLine();
            Material();
            Geometry();
            // Case-specific input goes last in the input region, after material and geometry.
            CreateCaseSpecificInput();
            sb.AppendLine();
            sb.AppendLine("#endregion");

            sb.AppendLine();

            sb.AppendLine("#region Ergebnis");
            sb.AppendLine();
            Calculation();
            sb.AppendLine();
            sb.AppendLine("#endregion");
            // Closes a block opened earlier in the emitted text, since this method opens none.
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

        protected override void PartialSafetyFactor()
        {
            sb.AppendLine("//Teilsicherheitsbeiwerte");
            // The component must exist in Loads; otherwise the as cast gives null and reading
            // DefaultValues throws.
            var sf = position.Loads.GetComponent<PartialSafetyFactor_SIA>() as PartialSafetyFactor_SIA;
            // The generated test fetches the same component and receives the values read here as
            // literal assignments.
            sb.AppendLine("PartialSafetyFactor_SIA sf = position.Loads.GetComponent<PartialSafetyFactor_SIA>() as PartialSafetyFactor_SIA;");
            // Lower-casing turns a Boolean's True or False text into the C# keywords true or
            // false.
            sb.AppendLine($"sf.DefaultValues = {sf.DefaultValues.ToString().ToLower()};");
            // GetTest has switched the thread to the invariant culture, so the generated code
            // always uses a point as decimal separator.
            sb.AppendLine($"sf.g = {sf.g};");
            sb.AppendLine($"sf.p = {sf.p};");
        }
    }
}
