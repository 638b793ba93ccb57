/*
 * Writes the SWE variant of a generated test, keeping the same region layout as the other
 * strategies. It adds more than they do: every geometry case also writes nose dimensions, cases
 * 1_1 and 1_2 add partial safety factors, and load cases 2_3 and 4_6 add snow and load train
 * values. Each helper reads a component from the position's loads or geometry. It then writes C#
 * statements that set those same values again when the generated test runs.
 */
using SellaVia.TestWriter.Contracts;
using HIT.Project;
using RENVAREX = HIT;
using System;

namespace HIT.TestWriter
{
    internal class TestWriterSWEStrategy : TestWriterStrategyBase
    {
        public TestWriterSWEStrategy(IServiceProvider serviceContainer) : base(serviceContainer) { }

        protected override void CreateText()
        {
            Header("SWETest");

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

        /// <summary>
        /// The base input for case 1_1 is written first and the safety factors after it, so they
        /// appear later in the input region.
        /// </summary>
        protected override void CreateCase1_1SpecificInput()
        {
            base.CreateCase1_1SpecificInput();

            this.PartialSafetyFactor();
        }

        protected override void CreateCase1_2SpecificInput()
        {
            base.CreateCase1_2SpecificInput();

            this.PartialSafetyFactor();
        }

        #region SpecificInputs

        protected override void PartialSafetyFactor()
        {
            sb.AppendLine("//Teilsicherheitsbeiwerte");

            // The component is read twice: once here for its values, and once more by the emitted
            // statement when the generated test runs.
            var pf = position.Loads.GetComponent<PartialSafetyFactor_SWE>() as PartialSafetyFactor_SWE;

            sb.AppendLine("PartialSafetyFactor_SWE sf = position.Loads.GetComponent<PartialSafetyFactor_SWE>() as PartialSafetyFactor_SWE;");
            // bool.ToString gives True or False, and lowering it yields the C# literals true and
            // false, as in sf.DefaultValues = true;.
            sb.AppendLine("sf.DefaultValues = " + pf.DefaultValues.ToString().ToLower() + ";");
            // GetTest has switched the thread to the invariant culture, so the emitted code uses a
            // decimal point.
            sb.AppendLine("sf.g = " + pf.g + ";");
            sb.AppendLine("sf.MueSnow = " + pf.MueSnow + ";");
            sb.AppendLine("sf.p = " + pf.p + ";");
            sb.AppendLine("sf.SaftyClass = " + pf.SaftyClass + ";");
        }

        /// <summary>
        /// Each geometry case writes the base geometry first and the nose second, so the nose lines
        /// always follow the base lines for that case.
        /// </summary>
        protected override void GeometryCase1_1()
        {
            base.GeometryCase1_1();
            this.NoseGeometry();
        }
        protected override void GeometryCase1_2()
        {
            base.GeometryCase1_2();
            this.NoseGeometry();
        }
        protected override void GeometryCase2()
        {
            base.GeometryCase2();
            this.NoseGeometry();
        }
        protected override void GeometryCase3()
        {
            base.GeometryCase3();
            this.NoseGeometry();
        }
        protected override void GeometryCase4()
        {
            base.GeometryCase4();
            this.NoseGeometry();
        }
        protected override void GeometryCase5()
        {
            base.GeometryCase5();
            NoseGeometry();
        }
        protected override void GeometryCase6()
        {
            base.GeometryCase6();
            this.NoseGeometry();
        }
        /// <summary>
        /// The snow load is written before the load train, after whatever the base adds for this
        /// load case group.
        /// </summary>
        protected override void LoadsCase2_3()
        {
            base.LoadsCase2_3();
            this.SnowLoad();
            this.LoadTrain();
        }
        protected override void LoadsCase4_6()
        {
            base.LoadsCase4_6();
            this.SnowLoad();
            this.LoadTrain();
        }

        private void NoseGeometry()
        {
            // Lengths are read in millimetres and written back with Linear.mm, so each generated
            // setter receives the unit the value was read in.
            var nose = position.Geometry.GetComponentObject<RENVAREX.Project.NoseGeometry>();

            sb.AppendLine(" NoseGeometry nose = position.Geometry.GetComponentObject<RENVAREX.Project.NoseGeometry>() as NoseGeometry;");
            sb.AppendLine("nose.set_nb(Linear.mm, " + nose.get_nb(SellaVia.Measurement.Linear.mm) + ");");
            // nh is read through the component's indexer with a unit argument, while the emitted
            // code sets it with set_nh.
            sb.AppendLine("nose.set_nh(Linear.mm, " + nose[SellaVia.Measurement.Linear.mm] + ");");
            sb.AppendLine("nose.set_nt(Linear.mm, " + nose.get_nt(SellaVia.Measurement.Linear.mm) + ");");
        }

        private void LoadTrain()
        {
            sb.AppendLine("//Lastzug");

            var lz = position.Loads.GetComponent<RENVAREX.Project.LoadTrain>() as RENVAREX.Project.LoadTrain;

            // When the position has no load train, only the comment line above is emitted and no
            // statements follow it.
            if (lz != null)
            {
                sb.AppendLine("LoadTrain loadTrain = position.Loads.GetComponent<LoadTrain>() as LoadTrain;");
                // The a value comes from the indexer, while l and q come from getters, with q in
                // kN per metre.
                sb.AppendLine("loadTrain.set_a(Linear.mm, " + lz[SellaVia.Measurement.Linear.mm] + ");");
                sb.AppendLine("loadTrain.set_l(Linear.mm, " + lz.get_l(SellaVia.Measurement.Linear.mm) + ");");
                sb.AppendLine("loadTrain.set_q(Lineload.kN_m, " + lz.get_q(SellaVia.Measurement.Lineload.kN_m) + ");");
            }
        }
        private void SnowLoad()
        {
            sb.AppendLine("//Schneelast");

            var sl = position.Loads.GetComponent<RENVAREX.Project.SnowLoad>() as RENVAREX.Project.SnowLoad;

            sb.AppendLine("SnowLoad snowLoad = position.Loads.GetComponent<SnowLoad>() as SnowLoad;");
            // s0 is read through the indexer in kN per square metre and written back with that
            // same unit.
            sb.AppendLine("snowLoad.set_s0(Distributedload.kN_m2, " + sl[SellaVia.Measurement.Distributedload.kN_m2] + ");");
        }

        #endregion
    }
}
