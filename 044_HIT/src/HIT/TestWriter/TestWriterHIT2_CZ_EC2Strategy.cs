/*
 * Builds the text of a test for the "CZ EC2 HIT2" design code. It writes its own header string and
 * keeps the step order of the other writers. It inherits the PartialSafetyFactor_CZ output from
 * TestWriterHIT2_CZStrategy.
 */
using System;

namespace HIT.TestWriter
{
    internal class TestWriterHIT2_CZ_EC2Strategy : TestWriterHIT2_CZStrategy
    {
        public TestWriterHIT2_CZ_EC2Strategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_CZEC2Test");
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
