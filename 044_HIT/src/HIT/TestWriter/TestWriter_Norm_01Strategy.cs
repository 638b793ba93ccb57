/*
 * Produces the ÖNorm_01 variant of the generated test text in the base string builder, in order:
 * header, input region (material, geometry, case-specific input), result region with the
 * calculation, then a closing brace. For cases 1_1 and 1_2 it adds moment and shear force loads
 * but no common input, and for case 2 it adds a spring constant.
 */
using SellaVia.TestWriter.Contracts;
using System;

namespace HIT.TestWriter
{
    internal class TestWriterÖNorm_01Strategy : TestWriterStrategyBase
    {
        public TestWriterÖNorm_01Strategy(IServiceProvider serviceContainer) : base(serviceContainer) { }

        protected override void CreateText()
        {
            this.Header("ÖNorm_01Test");

            sb.AppendLine("#region Eingabe");
            sb.AppendLine();

            this.Material();
            this.Geometry();

            this.CreateCaseSpecificInput();

            sb.AppendLine();
            sb.AppendLine("#endregion");

            sb.AppendLine();
            sb.AppendLine("#region Ergebnis");

            sb.AppendLine();
            // The calculation runs only after the input region is closed, so its output lands in
            // the result region.
            this.Calculation();

            sb.AppendLine();
            sb.AppendLine("#endregion");
            sb.AppendLine("}");
        }

        protected override void CommonCase1_1()
        {
        }

        protected override void CommonCase1_2()
        {
        }

        protected override void LoadsCase1_1()
        {
            this.LoadsMomentShearForce();
        }

        protected override void LoadsCase1_2()
        {
            this.LoadsMomentShearForce();
        }

        protected override void CommonCase2()
        {
            this.SpringConstant();
        }
    }
}
