/*
 * Builds the text of a test for the "CZ HIT2" design code in sb, in the shared Header, Eingabe,
 * Ergebnis and closing-brace order. Its only other change is to write the partial safety factors
 * from the position's PartialSafetyFactor_CZ component. TestWriterHIT2_CZ_EC2Strategy derives from
 * this class and inherits that output.
 */
using System;
using HIT.Project;
using SellaVia.Measurement;

namespace HIT.TestWriter
{
    internal class TestWriterHIT2_CZStrategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_CZStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_CZTest");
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
            // Requires a PartialSafetyFactor_CZ on the loads. If it is missing, the as-cast gives
            // null and the property reads below throw.
            var psf = position.Loads.GetComponent<PartialSafetyFactor_CZ>() as PartialSafetyFactor_CZ;
            sb.AppendLine("PartialSafetyFactor_CZ sf = position.Loads.GetComponent<PartialSafetyFactor_CZ>() as PartialSafetyFactor_CZ;");
            // Lowercasing turns the bool's True or False into the C# literals true or false. The
            // numeric values are written with their default string form.
            sb.AppendLine(string.Format("sf.DefaultValues = {0};", psf.DefaultValues.ToString().ToLower()));
            sb.AppendLine(string.Format("sf.Balustrade = {0};", psf.Balustrade));
            sb.AppendLine(string.Format("sf.Cover = {0};", psf.Cover));
            sb.AppendLine(string.Format("sf.ExLineLoads = {0};", psf.ExLineLoads));
            sb.AppendLine(string.Format("sf.gSlab = {0};", psf.gSlab));
            sb.AppendLine(string.Format("sf.mR = {0};", psf.mR));
            sb.AppendLine(string.Format("sf.pSlab = {0};", psf.pSlab));
        }
    }
}
