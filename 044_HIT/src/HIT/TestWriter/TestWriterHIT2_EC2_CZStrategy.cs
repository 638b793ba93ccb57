/*
 * Builds the text of a test for the "EC2 CZ HIT2" design code with its own header string and the
 * shared region order. It derives from TestWriterStrategyBase, not from the CZ HIT2 writer, so it
 * keeps the base safety-factor output.
 */
using System;

namespace HIT.TestWriter
{
    public class TestWriterHIT2_EC2_CZStrategy : TestWriterStrategyBase
    {
        public TestWriterHIT2_EC2_CZStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_EC2_CZTest");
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
