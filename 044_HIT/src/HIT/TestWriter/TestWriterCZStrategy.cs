/*
 * Builds the text of a test for the "CZ" design code in sb, in the shared Header, Eingabe,
 * Ergebnis and closing-brace order. Load cases 1.1 and 1.2 write moment and shear force, and case
 * 2 writes the spring constant. The partial safety factors are written from the position's
 * PartialSafetyFactor_CZ component.
 */
using System;
using HIT.Project;
using SellaVia.Measurement;

namespace HIT.TestWriter
{
    internal class TestWriterCZStrategy : TestWriterStrategyBase
    {
        public TestWriterCZStrategy(IServiceProvider serviceContainer)
            : base(serviceContainer)
        {
        }

        protected override void CreateText()
        {
            Header("CZTest");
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

        protected override void CommonCase2()
        {
            SpringConstant();
        }

        /// <summary>
        /// Emits code that fetches the same component inside the test and then assigns each value
        /// read here, so the test starts from the current factors.
        /// </summary>
        protected override void PartialSafetyFactor()
        {
            sb.AppendLine("//Teilsicherheitsbeiwerte");
            // The loads must carry a PartialSafetyFactor_CZ. Otherwise the as-cast yields null and
            // the next property read throws.
            var psf = position.Loads.GetComponent<PartialSafetyFactor_CZ>() as PartialSafetyFactor_CZ;
            sb.AppendLine("PartialSafetyFactor_CZ sf = position.Loads.GetComponent<PartialSafetyFactor_CZ>() as PartialSafetyFactor_CZ;");
            // The bool is lowercased so that it becomes a valid C# literal: True is written as
            // true.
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
