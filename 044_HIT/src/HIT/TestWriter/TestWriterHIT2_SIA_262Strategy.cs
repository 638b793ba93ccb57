/*
 * Builds the text of a test for the "SIA 262 HIT2" design code in sb, in the shared Header,
 * Eingabe, Ergebnis order. Its partial safety factors come from the position's
 * PartialSafetyFactor_SIA component: DefaultValues, g and p.
 */
using System;
using HIT.Project;

namespace HIT.TestWriter
{
    internal class TestWriterHIT2_SIA_262Strategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_SIA_262Strategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_SIA_262Test");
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
            // Requires a PartialSafetyFactor_SIA on the loads. A missing one makes the as-cast
            // null and the next read throws.
            var psf = position.Loads.GetComponent<PartialSafetyFactor_SIA>() as PartialSafetyFactor_SIA;
            sb.AppendLine("PartialSafetyFactor_SIA sf = position.Loads.GetComponent<PartialSafetyFactor_SIA>() as PartialSafetyFactor_SIA;");
            sb.AppendLine(string.Format("sf.DefaultValues = {0};", psf.DefaultValues.ToString().ToLower()));
            sb.AppendLine(string.Format("sf.g = {0};", psf.g));
            sb.AppendLine(string.Format("sf.p = {0};", psf.p));
        }
    }
}
