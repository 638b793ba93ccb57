/*
 * Builds the text of a test for the "BS" design code in sb, in the same order as the sibling
 * writers: Header, the Eingabe region with material, geometry and case-specific input, the
 * Ergebnis region with the calculation, and a closing brace.
 */
using System;

namespace HIT.TestWriter
{
    internal class TestWriterBSStrategy : TestWriterStrategyBase
    {
        public TestWriterBSStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("BSTest");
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
        #region x.1/x.2)
        /// <summary>
        /// Empty overrides, so cases 1.1 and 1.2 contribute no common input.
        /// </summary>
        protected override void CommonCase1_1()
        {
        }
       
        protected override void CommonCase1_2()
        {
        }

        protected override void LoadsCase1_1()
        {
            LoadsMomentShearForce();
        }

        protected override void LoadsCase1_2()
        {
            LoadsMomentShearForce();
        }
        #endregion

        /// <summary>
        /// Case 2 writes only the spring constant and skips the base version.
        /// </summary>
        protected override void CommonCase2()
        {
            SpringConstant();
        }
    }
}
