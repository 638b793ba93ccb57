/*
 * Builds the text of a test for the "BS HIT2" design code in sb: Header, the Eingabe region with
 * material, geometry and case-specific input, the Ergebnis region with the calculation, and a
 * closing brace. Every other step is inherited unchanged.
 */
using System;

namespace HIT.TestWriter
{
    internal class TestWriterHIT2_BSStrategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_BSStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_BSTest");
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
    }
}
