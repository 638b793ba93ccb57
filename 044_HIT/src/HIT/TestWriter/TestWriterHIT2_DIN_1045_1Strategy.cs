/*
 * Builds the text of a test for the "DIN 1045-1 HIT2" design code in sb. Unlike its siblings, it
 * calls SpecialElementsInput right after the case-specific input, so that output lands inside the
 * Eingabe region before the region is closed.
 */
using System;
namespace HIT.TestWriter
{
    public class TestWriterHIT2_DIN_1045_1Strategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_DIN_1045_1Strategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_DIN1045_1Test");
            sb.AppendLine("#region Eingabe");
            sb.AppendLine();
            Material();
            Geometry();
            CreateCaseSpecificInput();
            SpecialElementsInput();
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
    }
}
