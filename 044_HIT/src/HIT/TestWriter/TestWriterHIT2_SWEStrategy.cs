/*
 * Builds the text of a test for the "SWE HIT2" design code with its own header string and the
 * shared region order. It derives from TestWriterSWEStrategy, so every other step comes from that
 * writer.
 */
using System;

namespace HIT.TestWriter
{
    internal class TestWriterHIT2_SWEStrategy : TestWriterSWEStrategy
    {
       public TestWriterHIT2_SWEStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("HIT2_SWETest");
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
