/*
 * Builds the text of a test for the "PL HIT2" design code in sb, in the shared Header, Eingabe,
 * Ergebnis and closing-brace order. Its only other change is to write the partial safety factors,
 * which it reads from the position's PartialSafetyFactor_PL component and emits as assignments to
 * the same component inside the test.
 */
using System;
using HIT.Project;

namespace HIT.TestWriter
{
    internal class TestWriterHIT2_PLStrategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_PLStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_PLTest");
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
            // The loads must hold a PartialSafetyFactor_PL. If none is found, the as-cast yields
            // null and the next read throws.
            var psf = position.Loads.GetComponent<PartialSafetyFactor_PL>() as PartialSafetyFactor_PL;
            sb.AppendLine("PartialSafetyFactor_PL sf = position.Loads.GetComponent<PartialSafetyFactor_PL>() as PartialSafetyFactor_PL;");
            // The bool is lowercased into a valid literal, so True is written as true.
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
