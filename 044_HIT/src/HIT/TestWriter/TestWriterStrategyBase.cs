/*
 * Generates the C# source of a test method that rebuilds the HitPosition currently shown and
 * checks the results the application holds for it. GetTest takes the model from the view
 * controller, puts one fixed culture on the thread and calls the abstract CreateText, which a
 * subclass implements by calling the protected writers in the order the test should have. Each
 * writer reads a value from the live model and appends a line that sets the same value on a local
 * object in the generated test, usually by pairing a get_X call on the model with a set_X call in
 * the text. The position and sb fields are set by GetTest and read by every writer, so the writers
 * only produce valid output during a GetTest call. Calculation takes its expected values from the
 * selection service as it stands at generation time and does not run a calculation itself, while
 * setProperties and the getStringOf overloads use reflection to turn a whole object into setter
 * calls.
 */
using System;
using System.Linq;
using System.Text;
using System.Globalization;
using System.Threading;
using SellaVia.Common;
using SellaVia.TestWriter.Contracts;
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Project;
using SellaVia.Measurement;
using FentaVan.Extensions;

namespace HIT.TestWriter
{
    /// <summary>
    /// Subclasses implement only CreateText and may override the virtual writers. The case builders
    /// for Cases 2 to 6, their bearing writers and several shared helpers are private, so their
    /// content and the order in which they run stay fixed for every subclass.
    /// </summary>
    public abstract class TestWriterStrategyBase : ITestWriterStrategy
    {
        /// <summary>
        /// Model captured at the start of each GetTest call, and the source of every input value
        /// the writers emit. It is null before the first call and is replaced on every call,
        /// becoming null when the shown model is not a HitPosition.
        /// </summary>
        protected HitPosition position;
        protected ICalculation calculation;
        /// <summary>
        /// Buffer that all writers append to. GetTest creates a new one only when the model is a
        /// HitPosition, so a writer called outside GetTest meets either null or the text left over
        /// from the previous call.
        /// </summary>
        protected StringBuilder sb;
        /// <summary>
        /// Culture put on the current thread while the text is built. string.Format uses the
        /// thread's current culture, so every number in the generated code is formatted by this one
        /// culture and not by whatever culture the user has set.
        /// </summary>
        protected CultureInfo invariantCulture = new CultureInfo(string.Empty);
        /// <summary>
        /// Resolved once in the constructor. GetTest reads its Model on each call, so the generator
        /// always follows the position that is shown at the moment GetTest runs.
        /// </summary>
        private IViewController viewController;
        /// <summary>
        /// Kept so that Calculation can look up the selection service when the text is generated,
        /// not when the strategy is built.
        /// </summary>
        private readonly IServiceProvider m_serviceContainer;

        /// <summary>
        /// The view controller and calculation services are resolved once here, so later changes to
        /// the container's registrations are not seen by this instance. The container itself passes
        /// through ThrowIfNull before any lookup is made on it.
        /// </summary>
        public TestWriterStrategyBase(IServiceProvider serviceContainer)
        {
            this.m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer");
            viewController = serviceContainer.GetService<IViewController>();
            calculation = serviceContainer.GetService<ICalculation>();
        }

        /// <summary>
        /// Returns the whole generated test as one string, or a fixed error text when the model is
        /// not a HitPosition. The as-cast yields null both for a null model and for a model of
        /// another type.
        /// </summary>
        public string GetTest()
        {
            position = viewController.Model as HitPosition;
            if (position != null)
            {
                sb = new StringBuilder();
                // The thread's culture is saved here and put back after CreateText, so for the
                // whole run of the writers each string.Format call, for example one emitting a
                // double such as 2.5, formats with invariantCulture rather than the user's
                // culture.
                CultureInfo oldCI = Thread.CurrentThread.CurrentCulture;
                Thread.CurrentThread.CurrentCulture = invariantCulture;

                // Subclass hook. All text of the test comes from this call and the writers it
                // invokes, in exactly the order they are invoked.
                CreateText();

                // Put back before returning so that later formatting on this thread uses the
                // user's culture again.
                Thread.CurrentThread.CurrentCulture = oldCI;
                return sb.ToString();
            }
            return "Error: Position = null";
        }

        /// <summary>
        /// Implementations call the protected writers and may rely on position being non-null and
        /// sb being a new, empty buffer during the call.
        /// </summary>
        protected abstract void CreateText();

        /// <summary>
        /// Fügt den Kopf des Tests ein
        /// </summary>
        /// <param name="testName"></param>
        protected void Header(string testName)
        {
            // The generated method is marked as a test and put in the Generated category, so tests
            // produced this way can be told apart from hand-written ones.
            sb.AppendLine("[TestMethod]");
            sb.AppendLine("[TestCategory(\"Generated\")]");
            // Only dots, hyphens, spaces, parentheses and '#' in the position name are turned into
            // underscores; every other character passes through unchanged. For example testName
            // "Slab" and position "P 1.2(a)" give "public void Slab_P_1_2_a_()".
            sb.AppendLine(string.Format("public void {0}_{1}()", testName, position.Position.Replace('.', '_').Replace('-', '_').Replace(' ', '_').Replace('(', '_').Replace(')', '_').Replace('#', '_')));
            // Opens the method body. Header writes no matching closing brace.
            sb.AppendLine("{");
            // The generated test resolves its own view controller and builds a new HitPosition in
            // a local named position, and every later emitted line refers to that local name and
            // to the locals declared after it.
            sb.AppendLine("IViewController viewController = ApplicationServices.getSingletonService<IViewController>();");
            sb.AppendLine("HitPosition position = new HitPosition();");
            sb.AppendLine();
            // The geometry case string is written first and quoted, because the rest of the
            // generated input depends on it and because CreateCaseSpecificInput branches on this
            // same value.
            sb.AppendLine(string.Format("position.Geometry.GeometryCase = \"{0}\";", position.Geometry.GeometryCase));
            sb.AppendLine("//---- Norm");
            // The design code is emitted as a quoted string literal, taken as it is from the
            // model.
            sb.AppendLine(string.Format("position.GeneralStatements.DesignCode = \"{0}\";", position.GeneralStatements.DesignCode));
            sb.AppendLine();
        }

        /// <summary>
        /// Fügt die Material Eingabe ein.
        /// </summary>
        protected void Material()
        {
            // Concrete names go out as quoted strings and EModul as a bare number. Enum settings
            // are written as Type.Member, because formatting an enum value yields its member name,
            // so for example a SlabType value becomes a reference such as SlabType.Member.
            sb.AppendLine("//---- Material");
            sb.AppendLine("//Beton");
            sb.AppendLine(string.Format("position.GeneralStatements.Concrete = new Concrete(\"{0}\", {1});", position.GeneralStatements.Concrete.Name, position.GeneralStatements.Concrete.EModul));
            sb.AppendLine(string.Format("position.GeneralStatements.ConcreteSlab = new Concrete(\"{0}\", {1});", position.GeneralStatements.ConcreteSlab.Name, position.GeneralStatements.ConcreteSlab.EModul));
            sb.AppendLine("//Brandschutzanforderung");
            sb.AppendLine(string.Format("position.GeneralStatements.FireProtection = FireProtectionType.{0};", position.GeneralStatements.FireProtection));
            sb.AppendLine("//Art der Platte");
            sb.AppendLine(string.Format("position.GeneralStatements.SlabType = SlabType.{0};", position.GeneralStatements.SlabType));
            sb.AppendLine("//Art der Verschnittoptimierung");
            sb.AppendLine(string.Format("position.GeneralStatements.CuttingType = CuttingType.{0};", position.GeneralStatements.CuttingType));
            sb.AppendLine("//maximal zulässige Auslastung");
            // The utilization is a plain number, so its decimal separator depends on the culture
            // GetTest installed.
            sb.AppendLine(string.Format("position.GeneralStatements.MaximumUtilization = {0};", position.GeneralStatements.MaximumUtilization));
            sb.AppendLine("//Elementsortierung");
            sb.AppendLine(string.Format("position.GeneralStatements.ElementSorting = ElementSorting.{0};", position.GeneralStatements.ElementSorting));
        }

        /// <summary>
        /// Fügt die Geometrie Eingabe ein.
        /// </summary>
        protected void Geometry()
        {
            sb.AppendLine("//---- Geometrie");
            // This writer does not list properties by hand. setProperties walks every public
            // property of the hHitGeometry component and emits one setter call per property
            // against the local hHit declared on the next line.
            var hHit = position.Geometry.GetComponentObject<hHitGeometry>();
            sb.AppendLine(string.Format("hHitGeometry hHit = position.Geometry.GetComponentObject<hHitGeometry>();"));

            setProperties(hHit, "hHit");
        }

        /// <summary>
        /// Fügt die fallspezifischen Daten ein.
        /// </summary>
        protected void CreateCaseSpecificInput()
        {
            // The match is exact and case-sensitive. A geometry case that matches none of the
            // labels, including null, writes nothing here, so the generated test keeps the
            // defaults of its new position.
            switch (position.Geometry.GeometryCase)
            {
                case "Case1_1":
                    CreateCase1_1SpecificInput();
                    break;
                case "Case1_2":
                    CreateCase1_2SpecificInput();
                    break;
                case "Case1_3":
                    CreateCase1_3SpecificInput();
                    break;
                case "Case2":
                    CreateCase2SpecificInput();
                    break;
                case "Case3":
                    CreateCase3SpecificInput();
                    break;
                case "Case4":
                    CreateCase4SpecificInput();
                    break;
                case "Case5":
                    CreateCase5SpecificInput();
                    break;
                case "Case6":
                    CreateCase6SpecificInput();
                    break;
            }
        }

        /// <summary>
        /// The writers run in the order common inputs, geometry, bearing, loads. Each one declares
        /// locals in the generated method (usableElements, geo1, bearing1_1, loads), so running any
        /// of them twice in one test would emit duplicate declarations.
        /// </summary>
        protected virtual void CreateCase1_1SpecificInput()
        {
            CommonCase1_1();
            GeometryCase1_1();
            BearingCase1_1();
            LoadsCase1_1();
        }

        /// <summary>
        /// Fügt die allgemeinen Inputs 1.1 ein.
        /// </summary>
        protected virtual void CommonCase1_1()
        {
            // Case 1.1 writes the insulation width and the usable elements. Case 1.3, by contrast,
            // writes only the insulation width.
            InsulationWidth();
            UsableElements();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 1.1 ein.
        /// </summary>
        protected virtual void GeometryCase1_1()
        {
            // The model-side geo1 and the emitted local share a name but live in different
            // programs: one is read now, the other is filled when the test runs.
            var geo1 = position.Geometry.GetComponentObject<Case1Dot1SlabGeometrie>();
            sb.AppendLine("Case1Dot1SlabGeometrie geo1 = position.Geometry.GetComponentObject<HIT.Project.Case1Dot1SlabGeometrie>();");
            sb.AppendLine("//Anzahl Elemente");
            sb.AppendLine(string.Format("geo1.Count = {0};", geo1.Count));
            sb.AppendLine("//Betonüberdeckung");
            // The indexer read in millimetres supplies the value passed to set_nomC.
            sb.AppendLine(string.Format("geo1.set_nomC(Linear.mm, {0});", geo1[Linear.mm]));
        }

        /// <summary>
        /// Fügt die Eingaben der Einwirkungen für Fall 1.1 ein.
        /// </summary>
        protected virtual void LoadsCase1_1()
        {
            // Cases 1.1 and 1.2 share the reflective load writer, so every public property of
            // their load component ends up in the test.
            LoadsMassVVasM();
        }

        /// <summary>
        /// Fügt die Eingaben des Bearings für den Fall 1.1 ein.
        /// </summary>
        private void BearingCase1_1()
        {
            // GetComponent is cast with as, so a component of another type gives null and the
            // first member access below throws NullReferenceException. Only the height offset
            // parallel to X is written for this case.
            var bearing1_1 = position.Bearing.GetComponent<HitBearingCase1_1>() as HitBearingCase1_1;
            sb.AppendLine("HitBearingCase1_1 bearing1_1 = position.Bearing.GetComponent<HitBearingCase1_1>() as HitBearingCase1_1;");
            sb.AppendLine("//Auflager");
            sb.AppendLine(string.Format("bearing1_1.HeightOffsetParallelToX.OffsetType = HeightOffsetType.{0};", bearing1_1.HeightOffsetParallelToX.OffsetType));
            sb.AppendLine(string.Format("bearing1_1.HeightOffsetParallelToX.set_Width(Linear.mm, {0});", bearing1_1.HeightOffsetParallelToX[Linear.mm]));
        }

        /// <summary>
        /// Same sequence as Case 1.1, with the Case 1.2 geometry and bearing types.
        /// </summary>
        protected virtual void CreateCase1_2SpecificInput()
        {
            CommonCase1_2();
            GeometryCase1_2();
            BearingCase1_2();
            LoadsCase1_2();
        }

        /// <summary>
        /// Fügt die allgemeinen Inputs 1.2 ein.
        /// </summary>
        protected virtual void CommonCase1_2()
        {
            InsulationWidth();
            UsableElements();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 1.2 ein.
        /// </summary>
        protected virtual void GeometryCase1_2()
        {
            var geo12 = position.Geometry.GetComponentObject<Case1Dot2SlabGeometrie>();
            sb.AppendLine("Case1Dot2SlabGeometrie geo12 = position.Geometry.GetComponentObject<HIT.Project.Case1Dot2SlabGeometrie>();");
            sb.AppendLine("//Plattenbreite");
            // The uncast indexer of Case1Dot2SlabGeometrie feeds set_B here.
            sb.AppendLine(string.Format("geo12.set_B(Linear.mm, {0});", geo12[Linear.mm]));
            sb.AppendLine("//Betonüberdeckung");
            // The cast makes the compiler bind the indexer declared on CaseSlabGeomerie, so the
            // value written for nomC comes from that declaration and not from the one used for B
            // just above.
            sb.AppendLine(string.Format("geo12.set_nomC(Linear.mm, {0});", ((CaseSlabGeomerie)geo12)[Linear.mm]));
        }

        /// <summary>
        /// Fügt die Eingaben der Einwirkungen für Fall 1.2 ein.
        /// </summary>
        protected virtual void LoadsCase1_2()
        {
            LoadsMassVVasM();
        }

        /// <summary>
        /// Fügt die Eingaben des Bearings für den Fall 1.2 ein.
        /// </summary>
        private void BearingCase1_2()
        {
            var bearing1_2 = position.Bearing.GetComponent<HitBearingCase1_2>() as HitBearingCase1_2;
            sb.AppendLine("HitBearingCase1_2 bearing1_2 = position.Bearing.GetComponent<HitBearingCase1_2>() as HitBearingCase1_2;");
            sb.AppendLine("//Auflager");
            sb.AppendLine(string.Format("bearing1_2.HeightOffsetParallelToX.OffsetType = HeightOffsetType.{0};", bearing1_2.HeightOffsetParallelToX.OffsetType));
            sb.AppendLine(string.Format("bearing1_2.HeightOffsetParallelToX.set_Width(Linear.mm, {0});", bearing1_2.HeightOffsetParallelToX[Linear.mm]));
        }

        /// <summary>
        /// Case 1.3 has no bearing writer and uses its own load writer in place of the reflective
        /// one.
        /// </summary>
        protected virtual void CreateCase1_3SpecificInput()
        {
            CommonCase1_3();
            GeometryCase1_3();
            LoadsCase1_3();
        }

        /// <summary>
        /// Fügt die allgemeinen Inputs für den Fall 1.3 ein.
        /// </summary>
        protected virtual void CommonCase1_3()
        {
            InsulationWidth();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 1.3 ein.
        /// </summary>
        protected virtual void GeometryCase1_3()
        {
            //Geometrie
            var geo1 = position.Geometry.GetComponentObject<Case1Dot3SlabGeometrie>();
            // Declared with var. The name geo1 is also used by Case 1.1, but only one case runs
            // per test, so the two declarations never meet.
            sb.AppendLine("var geo1 = position.Geometry.GetComponentObject<HIT.Project.Case1Dot3SlabGeometrie>();");
            sb.AppendLine("//Anzahl Elemente");
            sb.AppendLine(string.Format("geo1.Count = {0};", geo1.Count));
            sb.AppendLine("//Betonüberdeckung");
            sb.AppendLine(string.Format("geo1.set_nomC(Linear.mm, {0});", ((CaseSlabGeomerie)geo1)[Linear.mm]));
        }

        /// <summary>
        /// Fügt die Eingaben der Einwirkungen für Fall 1.3 ein.
        /// </summary>
        protected virtual void LoadsCase1_3()
        {
            //Einwirkungen
            sb.AppendLine("//Einwirkungen");
            // loads3 is the model object, and loads2 is the name of the local in the generated
            // code. The section is an enum, the moments are read in kNm, and the indexer read in
            // kN supplies maxVed.
            var loads3 = position.Loads.GetComponent<LoadsSc>() as LoadsSc;
            sb.AppendLine("var loads2 = position.Loads.GetComponent<LoadsSc>() as LoadsSc;");
            sb.AppendLine(string.Format("loads2.Section = EScSection.{0};", loads3.Section));
            sb.AppendLine(string.Format("loads2.set_maxMed(PointMoment.kNm, {0});", loads3.get_maxMed(PointMoment.kNm)));
            sb.AppendLine(string.Format("loads2.set_minMed(PointMoment.kNm, {0});", loads3.get_minMed(PointMoment.kNm)));
            sb.AppendLine(string.Format("loads2.set_maxVed(Pointload.kN, {0});", loads3[Pointload.kN]));
        }

        /// <summary>
        /// Case 2 adds the partial safety factors after the loads. Cases 2 and 3 share
        /// LoadsCase2_3.
        /// </summary>
        private void CreateCase2SpecificInput()
        {
            CommonCase2();
            GeometryCase2();
            BearingCase2();
            LoadsCase2_3();
            PartialSafetyFactor();
        }

        /// <summary>
        /// Fügt die allgemeinen Inputs für den Fall 2 ein.
        /// </summary>
        protected virtual void CommonCase2()
        {
            // The order is spring constant, usable elements, then insulation width. Cases 3 to 6
            // put the cutting type in front of the same three.
            SpringConstant();
            UsableElements();
            InsulationWidth();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 2 ein.
        /// </summary>
        protected virtual void GeometryCase2()
        {
            var geo2 = position.Geometry.GetComponentObject<Case2SlabGeometrie>();
            sb.AppendLine("Case2SlabGeometrie geo2 = position.Geometry.GetComponentObject<HIT.Project.Case2SlabGeometrie>();");
            sb.AppendLine("//Plattenbreite");
            // B comes from the Case2SlabGeometrie indexer in millimetres, while nomC further down
            // uses the CaseSlabGeomerie indexer through a cast.
            sb.AppendLine(string.Format("geo2.set_B(Linear.mm, {0});", geo2[Linear.mm]));
            sb.AppendLine("//Plattenbereichslänge");
            sb.AppendLine(string.Format("geo2.set_L(Linear.mm, {0});", geo2.get_L(Linear.mm)));
            sb.AppendLine("//rechnerische Auflagertiefe");
            sb.AppendLine(string.Format("geo2.set_ty(Linear.mm, {0});", geo2.get_ty(Linear.mm)));
            sb.AppendLine(string.Format("geo2.set_tx(Linear.mm, {0});", geo2.get_tx(Linear.mm)));
            sb.AppendLine("//Betonüberdeckung");
            sb.AppendLine(string.Format("geo2.set_nomC(Linear.mm, {0});", ((CaseSlabGeomerie)geo2)[Linear.mm]));
        }

        /// <summary>
        /// Fügt die Eingaben des Bearings für den Fall 2 ein.
        /// </summary>
        private void BearingCase2()
        {
            // Same as-cast pattern as the other bearing writers: a component of the wrong type
            // leads to a NullReferenceException on the first property read.
            var bearing2 = position.Bearing.GetComponent<HitBearingCase2>() as HitBearingCase2;
            sb.AppendLine("HitBearingCase2 bearing2 = position.Bearing.GetComponent<HitBearingCase2>() as HitBearingCase2;");
            sb.AppendLine("//Auflager");
            sb.AppendLine(string.Format("bearing2.Piece = BearingPieceType.{0};", bearing2.Piece));
            sb.AppendLine(string.Format("bearing2.OnePieceSupport = SupportType.{0};", bearing2.OnePieceSupport));
            // Booleans format as "True" or "False", so they are lowercased to become valid C#
            // literals.
            sb.AppendLine(string.Format("bearing2.ShiftSupportAllowed = {0};", bearing2.ShiftSupportAllowed.ToString().ToLower()));
            // Numbers are lowercased too, which leaves plain digits alone and turns an exponent
            // form such as 1E-05 into 1e-05, still a valid literal.
            sb.AppendLine(string.Format("bearing2.set_NotchStart(Linear.mm, {0});", bearing2[Linear.mm].ToString().ToLower()));
            sb.AppendLine(string.Format("bearing2.set_NotchEnd(Linear.mm, {0});", bearing2.get_NotchEnd(Linear.mm).ToString().ToLower()));
            sb.AppendLine(string.Format("bearing2.HeightOffsetParallelToX.OffsetType = HeightOffsetType.{0};", bearing2.HeightOffsetParallelToX.OffsetType));
            sb.AppendLine(string.Format("bearing2.HeightOffsetParallelToX.set_Width(Linear.mm, {0});", bearing2.HeightOffsetParallelToX[Linear.mm]));

            // Clear is always emitted, and parts are re-added only for Multipiece, so for any
            // other piece type the test's list ends up empty whatever the model holds.
            sb.AppendLine("bearing2.XBearingParts.Clear();");
            if (bearing2.Piece == BearingPieceType.Multipiece)
            {
                // Each part is added and then set through index i. Because the list was cleared
                // first, index i is the part just added. For two model parts the output is Add,
                // set [0], Add, set [1].
                for (int i = 0; i < bearing2.XBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//X-Bearing Part {0}", i));
                    sb.AppendLine("bearing2.XBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing2.XBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing2.XBearingParts[i].get_l(Linear.mm)));
                    // x0 is read through the part's indexer in millimetres, while the other
                    // lengths use named getters.
                    sb.AppendLine(string.Format("bearing2.XBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing2.XBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing2.XBearingParts[{0}].Support = SupportType.{1};", i, bearing2.XBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing2.XBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing2.XBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing2.XBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing2.XBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing2.XBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing2.XBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
            }
        }

        private void CreateCase3SpecificInput()
        {
            CommonCase3();
            GeometryCase3();
            BearingCase3();
            LoadsCase2_3();
            PartialSafetyFactor();
        }

        /// <summary>
        /// Case 3 starts with the cutting type, then the same three common inputs that Case 2
        /// writes.
        /// </summary>
        private void CommonCase3()
        {
            CuttingType();
            SpringConstant();
            UsableElements();
            InsulationWidth();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 3 ein.
        /// </summary>
        protected virtual void GeometryCase3()
        {
            var geo3 = position.Geometry.GetComponentObject<Case3SlabGeometrie>();
            sb.AppendLine("Case3SlabGeometrie geo3 = position.Geometry.GetComponentObject<HIT.Project.Case3SlabGeometrie>();");
            sb.AppendLine("//Plattenbreite");
            // The cast binds the Case2SlabGeometrie indexer for B, whereas the uncast indexer of
            // Case3SlabGeometrie is the one used for Lk further down.
            sb.AppendLine(string.Format("geo3.set_B(Linear.mm, {0});", ((Case2SlabGeometrie)geo3)[Linear.mm]));
            sb.AppendLine("//Plattenbereichslänge");
            sb.AppendLine(string.Format("geo3.set_L(Linear.mm, {0});", geo3.get_L(Linear.mm)));
            sb.AppendLine("//rechnerische Auflagertiefe");
            sb.AppendLine(string.Format("geo3.set_ty(Linear.mm, {0});", geo3.get_ty(Linear.mm)));
            sb.AppendLine(string.Format("geo3.set_tx(Linear.mm, {0});", geo3.get_tx(Linear.mm)));
            sb.AppendLine("//Plattenausleger");
            sb.AppendLine(string.Format("geo3.set_Lk(Linear.mm, {0});", geo3[Linear.mm]));
            sb.AppendLine(string.Format("geo3.set_Lk(Linear.mm, {0});", geo3[Linear.mm]));
            sb.AppendLine("//Betonüberdeckung");
            // nomC comes from the CaseSlabGeomerie indexer through a cast, and nomCy from its own
            // getter.
            sb.AppendLine(string.Format("geo3.set_nomC(Linear.mm, {0});", ((CaseSlabGeomerie)geo3)[Linear.mm]));
            sb.AppendLine(string.Format("geo3.set_nomCy(Linear.mm, {0});", geo3.get_nomCy(Linear.mm)));
        }

        /// <summary>
        /// Fügt die Eingaben des Bearings für den Fall 3 ein.
        /// </summary>
        private void BearingCase3()
        {
            // Case 3 writes the offset type parallel to X but the width parallel to Y, and it
            // clears both part lists in the generated test before any are added.
            var bearing3 = position.Bearing.GetComponent<HitBearingCase3>() as HitBearingCase3;
            sb.AppendLine("HitBearingCase3 bearing3 = position.Bearing.GetComponent<HitBearingCase3>() as HitBearingCase3;");
            sb.AppendLine("//Auflager");
            sb.AppendLine(string.Format("bearing3.Piece = BearingPieceType.{0};", bearing3.Piece));
            sb.AppendLine(string.Format("bearing3.OnePieceSupport = SupportType.{0};", bearing3.OnePieceSupport));
            sb.AppendLine(string.Format("bearing3.ShiftSupportAllowed = {0};", bearing3.ShiftSupportAllowed.ToString().ToLower()));
            sb.AppendLine(string.Format("bearing3.HeightOffsetParallelToX.OffsetType = HeightOffsetType.{0};", bearing3.HeightOffsetParallelToX.OffsetType));
            sb.AppendLine(string.Format("bearing3.HeightOffsetParallelToY.set_Width(Linear.mm, {0});", bearing3.HeightOffsetParallelToY[Linear.mm]));
            sb.AppendLine("bearing3.XBearingParts.Clear();");
            sb.AppendLine("bearing3.YBearingParts.Clear();");
            if (bearing3.Piece == BearingPieceType.Multipiece)
            {
                for (int i = 0; i < bearing3.XBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//X-Bearing Part {0}", i));
                    sb.AppendLine("bearing3.XBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing3.XBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing3.XBearingParts[i].get_l(Linear.mm)));
                    sb.AppendLine(string.Format("bearing3.XBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing3.XBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing3.XBearingParts[{0}].Support = SupportType.{1};", i, bearing3.XBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing3.XBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing3.XBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing3.XBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing3.XBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing3.XBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing3.XBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
                // Y parts follow the same Add-then-index pattern as the X parts, with their own
                // index count starting at zero.
                for (int i = 0; i < bearing3.YBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//Y-Bearing Part {0}", i));
                    sb.AppendLine("bearing3.YBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing3.YBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing3.YBearingParts[i].get_l(Linear.mm)));
                    sb.AppendLine(string.Format("bearing3.YBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing3.YBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing3.YBearingParts[{0}].Support = SupportType.{1};", i, bearing3.YBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing3.YBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing3.YBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing3.YBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing3.YBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing3.YBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing3.YBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
            }
            else
            {
                // For a single-piece bearing no parts are written, and only the side length is
                // emitted.
                sb.AppendLine(string.Format("bearing3.set_BearingSideLength(Linear.mm, {0});", bearing3.get_BearingSideLength(Linear.mm)));
            }
        }

        /// <summary>
        /// Cases 4, 5 and 6 share LoadsCase4_6 and the partial safety factors.
        /// </summary>
        private void CreateCase4SpecificInput()
        {
            CommonCase4();
            GeometryCase4();
            BearingCase4();
            LoadsCase4_6();
            PartialSafetyFactor();
        }

        private void CommonCase4()
        {
            CuttingType();
            SpringConstant();
            UsableElements();
            InsulationWidth();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 4 ein.
        /// </summary>
        protected virtual void GeometryCase4()
        {
            // Unlike Cases 3 and 5, B here is read without a cast to Case2SlabGeometrie.
            var geo4 = position.Geometry.GetComponentObject<Case4SlabGeometrie>();
            sb.AppendLine("Case4SlabGeometrie geo4 = position.Geometry.GetComponentObject<HIT.Project.Case4SlabGeometrie>();");
            sb.AppendLine("//Plattenbreite");
            sb.AppendLine(string.Format("geo4.set_B(Linear.mm, {0});", geo4[Linear.mm]));
            sb.AppendLine("//Plattenbereichslänge");
            sb.AppendLine(string.Format("geo4.set_L(Linear.mm, {0});", geo4.get_L(Linear.mm)));
            sb.AppendLine("//rechnerische Auflagertiefe");
            sb.AppendLine(string.Format("geo4.set_ty(Linear.mm, {0});", geo4.get_ty(Linear.mm)));
            sb.AppendLine(string.Format("geo4.set_tx(Linear.mm, {0});", geo4.get_tx(Linear.mm)));
            sb.AppendLine("//Betonüberdeckung");
            sb.AppendLine(string.Format("geo4.set_nomC(Linear.mm, {0});", ((CaseSlabGeomerie)geo4)[Linear.mm]));
            sb.AppendLine(string.Format("geo4.set_nomCy(Linear.mm, {0});", geo4.get_nomCy(Linear.mm)));
        }

        /// <summary>
        /// Fügt die Eingaben des Bearings für den Fall 4 ein.
        /// </summary>
        private void BearingCase4()
        {
            // Case 4 adds the corner point support flag. It has no single-piece branch, so a
            // non-Multipiece bearing only gets the header values and the two Clear calls.
            var bearing4 = position.Bearing.GetComponent<HitBearingCase4>() as HitBearingCase4;
            sb.AppendLine("HitBearingCase4 bearing4 = position.Bearing.GetComponent<HitBearingCase4>() as HitBearingCase4;");
            sb.AppendLine("//Auflager");
            sb.AppendLine(string.Format("bearing4.Piece = BearingPieceType.{0};", bearing4.Piece));
            sb.AppendLine(string.Format("bearing4.OnePieceSupport = SupportType.{0};", bearing4.OnePieceSupport));
            sb.AppendLine(string.Format("bearing4.ShiftSupportAllowed = {0};", bearing4.ShiftSupportAllowed.ToString().ToLower()));
            sb.AppendLine(string.Format("bearing4.CornerPointSupport = {0};", bearing4.CornerPointSupport.ToString().ToLower()));
            sb.AppendLine(string.Format("bearing4.HeightOffsetParallelToX.OffsetType = HeightOffsetType.{0};", bearing4.HeightOffsetParallelToX.OffsetType));
            sb.AppendLine(string.Format("bearing4.HeightOffsetParallelToY.set_Width(Linear.mm, {0});", bearing4.HeightOffsetParallelToY[Linear.mm]));
            sb.AppendLine("bearing4.XBearingParts.Clear();");
            sb.AppendLine("bearing4.YBearingParts.Clear();");
            if (bearing4.Piece == BearingPieceType.Multipiece)
            {
                for (int i = 0; i < bearing4.XBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//X-Bearing Part {0}", i));
                    sb.AppendLine("bearing4.XBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing4.XBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing4.XBearingParts[i].get_l(Linear.mm)));
                    sb.AppendLine(string.Format("bearing4.XBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing4.XBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing4.XBearingParts[{0}].Support = SupportType.{1};", i, bearing4.XBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing4.XBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing4.XBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing4.XBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing4.XBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing4.XBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing4.XBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
                for (int i = 0; i < bearing4.YBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//Y-Bearing Part {0}", i));
                    sb.AppendLine("bearing4.YBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing4.YBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing4.YBearingParts[i].get_l(Linear.mm)));
                    sb.AppendLine(string.Format("bearing4.YBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing4.YBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing4.YBearingParts[{0}].Support = SupportType.{1};", i, bearing4.YBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing4.YBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing4.YBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing4.YBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing4.YBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing4.YBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing4.YBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
            }
        }
        private void CreateCase5SpecificInput()
        {
            CommonCase5();
            GeometryCase5();
            BearingCase5();
            LoadsCase4_6();
            PartialSafetyFactor();
        }

        private void CommonCase5()
        {
            CuttingType();
            SpringConstant();
            UsableElements();
            InsulationWidth();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 5 ein.
        /// </summary>
        protected virtual void GeometryCase5()
        {
            var geo5 = position.Geometry.GetComponentObject<Case5SlabGeometrie>();
            sb.AppendLine("Case5SlabGeometrie geo5 = position.Geometry.GetComponentObject<HIT.Project.Case5SlabGeometrie>();");
            sb.AppendLine("//Plattenbreite");
            // B comes from the Case2SlabGeometrie indexer through the cast, and Lkx from the
            // uncast Case5SlabGeometrie indexer two steps below.
            sb.AppendLine(string.Format("geo5.set_B(Linear.mm, {0});", ((Case2SlabGeometrie)geo5)[Linear.mm]));
            sb.AppendLine("//Plattenbereichslänge");
            sb.AppendLine(string.Format("geo5.set_L(Linear.mm, {0});", geo5.get_L(Linear.mm)));
            sb.AppendLine("//rechnerische Auflagertiefe");
            sb.AppendLine(string.Format("geo5.set_ty(Linear.mm, {0});", geo5.get_ty(Linear.mm)));
            sb.AppendLine(string.Format("geo5.set_tx(Linear.mm, {0});", geo5.get_tx(Linear.mm)));
            sb.AppendLine("//Plattenausleger");
            sb.AppendLine(string.Format("geo5.set_Lkx(Linear.mm, {0});", geo5[Linear.mm]));
            sb.AppendLine(string.Format("geo5.set_Lky(Linear.mm, {0});", geo5.get_Lky(Linear.mm)));
            sb.AppendLine("//Betonüberdeckung");
            sb.AppendLine(string.Format("geo5.set_nomC(Linear.mm, {0});", ((CaseSlabGeomerie)geo5)[Linear.mm]));
            sb.AppendLine(string.Format("geo5.set_nomCy(Linear.mm, {0});", geo5.get_nomCy(Linear.mm)));
        }

        /// <summary>
        /// Fügt die Eingaben des Bearings für den Fall 5 ein.
        /// </summary>
        private void BearingCase5()
        {
            // Case 5 mirrors Case 4, but a single-piece bearing writes the edge element length
            // instead of parts.
            var bearing5 = position.Bearing.GetComponent<HitBearingCase5>() as HitBearingCase5;
            sb.AppendLine("HitBearingCase5 bearing5 = position.Bearing.GetComponent<HitBearingCase5>() as HitBearingCase5;");
            sb.AppendLine("//Auflager");
            sb.AppendLine(string.Format("bearing5.Piece = BearingPieceType.{0};", bearing5.Piece));
            sb.AppendLine(string.Format("bearing5.OnePieceSupport = SupportType.{0};", bearing5.OnePieceSupport));
            sb.AppendLine(string.Format("bearing5.ShiftSupportAllowed = {0};", bearing5.ShiftSupportAllowed.ToString().ToLower()));
            sb.AppendLine(string.Format("bearing5.CornerPointSupport = {0};", bearing5.CornerPointSupport.ToString().ToLower()));
            sb.AppendLine(string.Format("bearing5.HeightOffsetParallelToX.OffsetType = HeightOffsetType.{0};", bearing5.HeightOffsetParallelToX.OffsetType));
            sb.AppendLine(string.Format("bearing5.HeightOffsetParallelToY.set_Width(Linear.mm, {0});", bearing5.HeightOffsetParallelToY[Linear.mm]));
            sb.AppendLine("bearing5.XBearingParts.Clear();");
            sb.AppendLine("bearing5.YBearingParts.Clear();");
            if (bearing5.Piece == BearingPieceType.Multipiece)
            {
                for (int i = 0; i < bearing5.XBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//X-Bearing Part {0}", i));
                    sb.AppendLine("bearing5.XBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing5.XBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing5.XBearingParts[i].get_l(Linear.mm)));
                    sb.AppendLine(string.Format("bearing5.XBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing5.XBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing5.XBearingParts[{0}].Support = SupportType.{1};", i, bearing5.XBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing5.XBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing5.XBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing5.XBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing5.XBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing5.XBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing5.XBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
                for (int i = 0; i < bearing5.YBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//Y-Bearing Part {0}", i));
                    sb.AppendLine("bearing5.YBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing5.YBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing5.YBearingParts[i].get_l(Linear.mm)));
                    sb.AppendLine(string.Format("bearing5.YBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing5.YBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing5.YBearingParts[{0}].Support = SupportType.{1};", i, bearing5.YBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing5.YBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing5.YBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing5.YBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing5.YBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing5.YBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing5.YBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
            }
            else
            {
                sb.AppendLine(string.Format("bearing5.set_EdgeElementLength(Linear.mm, {0});", bearing5.get_EdgeElementLength(Linear.mm)));
            }
        }

        /// <summary>
        /// Case 6 follows the Case 4 and 5 sequence with its own geometry and bearing types.
        /// </summary>
        private void CreateCase6SpecificInput()
        {
            CommonCase6();
            GeometryCase6();
            BearingCase6();
            LoadsCase4_6();
            PartialSafetyFactor();
        }

        private void CommonCase6()
        {
            CuttingType();
            SpringConstant();
            UsableElements();
            InsulationWidth();
        }

        /// <summary>
        /// Fügt die Geometrie-Inputs für Fall 6 ein.
        /// </summary>
        protected virtual void GeometryCase6()
        {
            var geo6 = position.Geometry.GetComponentObject<Case6SlabGeometrie>();
            sb.AppendLine("Case6SlabGeometrie geo6 = position.Geometry.GetComponentObject<HIT.Project.Case6SlabGeometrie>();");
            sb.AppendLine("//Plattenbreite");
            sb.AppendLine(string.Format("geo6.set_B(Linear.mm, {0});", ((Case2SlabGeometrie)geo6)[Linear.mm]));
            sb.AppendLine("//Plattenbereichslänge");
            sb.AppendLine(string.Format("geo6.set_L(Linear.mm, {0});", geo6.get_L(Linear.mm)));
            sb.AppendLine("//rechnerische Auflagertiefe");
            sb.AppendLine(string.Format("geo6.set_ty(Linear.mm, {0});", geo6.get_ty(Linear.mm)));
            sb.AppendLine(string.Format("geo6.set_tx(Linear.mm, {0});", geo6.get_tx(Linear.mm)));
            // LSt is read through the uncast Case6SlabGeometrie indexer, while B above goes
            // through the Case2SlabGeometrie cast.
            sb.AppendLine(string.Format("geo6.set_LSt(Linear.mm, {0});", geo6[Linear.mm]));
            sb.AppendLine("//Betonüberdeckung");
            sb.AppendLine(string.Format("geo6.set_nomC(Linear.mm, {0});", ((CaseSlabGeomerie)geo6)[Linear.mm]));
        }

        /// <summary>
        /// Fügt die Eingaben des Bearings für den Fall 6 ein.
        /// </summary>
        private void BearingCase6()
        {
            // Case 6 writes a point support flag and has only X parts, so no Y list is cleared or
            // filled.
            var bearing6 = position.Bearing.GetComponent<HitBearingCase6>() as HitBearingCase6;
            sb.AppendLine("HitBearingCase6 bearing6 = position.Bearing.GetComponent<HitBearingCase6>() as HitBearingCase6;");
            sb.AppendLine("//Auflager");
            sb.AppendLine(string.Format("bearing6.Piece = BearingPieceType.{0};", bearing6.Piece));
            sb.AppendLine(string.Format("bearing6.OnePieceSupport = SupportType.{0};", bearing6.OnePieceSupport));
            sb.AppendLine(string.Format("bearing6.ShiftSupportAllowed = {0};", bearing6.ShiftSupportAllowed.ToString().ToLower()));
            sb.AppendLine(string.Format("bearing6.PointSupport = {0};", bearing6.PointSupport.ToString().ToLower()));
            sb.AppendLine(string.Format("bearing6.HeightOffsetParallelToX.OffsetType = HeightOffsetType.{0};", bearing6.HeightOffsetParallelToX.OffsetType));
            sb.AppendLine(string.Format("bearing6.HeightOffsetParallelToX.set_Width(Linear.mm, {0});", bearing6.HeightOffsetParallelToX[Linear.mm]));
            sb.AppendLine("bearing6.XBearingParts.Clear();");
            if (bearing6.Piece == BearingPieceType.Multipiece)
            {
                for (int i = 0; i < bearing6.XBearingParts.Count; i++)
                {
                    sb.AppendLine(string.Format("//X-Bearing Part {0}", i));
                    sb.AppendLine("bearing6.XBearingParts.Add(new BearingPart());");
                    sb.AppendLine(string.Format("bearing6.XBearingParts[{0}].set_l(Linear.mm, {1});", i, bearing6.XBearingParts[i].get_l(Linear.mm)));
                    sb.AppendLine(string.Format("bearing6.XBearingParts[{0}].set_x0(Linear.mm, {1});", i, bearing6.XBearingParts[i][Linear.mm]));
                    sb.AppendLine(string.Format("bearing6.XBearingParts[{0}].Support = SupportType.{1};", i, bearing6.XBearingParts[i].Support));
                    sb.AppendLine(string.Format("bearing6.XBearingParts[{0}].HeightOffsetType = HeightOffsetType.{1};", i, bearing6.XBearingParts[i].HeightOffsetType));
                    sb.AppendLine(string.Format("bearing6.XBearingParts[{0}].set_HeightOffsetWidth(Linear.mm, {1});", i, bearing6.XBearingParts[i].get_HeightOffsetWidth(Linear.mm)));
                    sb.AppendLine(string.Format("bearing6.XBearingParts[{0}].set_ConcreteCover(Linear.mm, {1});", i, bearing6.XBearingParts[i].get_ConcreteCover(Linear.mm)));
                }
            }
        }

        /// <summary>
        /// The hard cast throws InvalidCastException if the component has another type. A null
        /// passes the cast and then fails in setProperties at obj.GetType().
        /// </summary>
        private void LoadsMassVVasM()
        {
            var loads = (LoadsMassVAndVasM)position.Loads.GetComponent<LoadsMassVAndVasM>();
            sb.AppendLine("LoadsMassVAndVasM loads = (LoadsMassVAndVasM)position.Loads.GetComponent<LoadsMassVAndVasM>();");
            setProperties(loads, "loads");
        }

        /// <summary>
        /// Fügt die Eingaben der Einwirkungen ein.
        /// </summary>
        protected void LoadsMomentShearForce()
        {
            // Declares the same generated local name loads as LoadsMassVVasM, so the two cannot
            // both be emitted into one test method.
            var loads = (LoadsMomentAndShearforce)position.Loads.GetComponent<LoadsMomentAndShearforce>();
            sb.AppendLine("LoadsMomentAndShearforce loads = (LoadsMomentAndShearforce)position.Loads.GetComponent<LoadsMomentAndShearforce>();");
            setProperties(loads, "loads");
        }

        /// <summary>
        /// Fügt die Eingaben für IsolierBreite ein.
        /// </summary>
        private void InsulationWidth()
        {
            sb.AppendLine("//Insulating width");
            // The insulating width is an enum and is emitted as EInsulatingWidth.Member.
            sb.AppendLine(string.Format("position.GeneralStatements.InsulatingWidth = EInsulatingWidth.{0};", position.GeneralStatements.InsulatingWidth));
        }

        /// <summary>
        /// Fügt die Eingaben für verwendbare Elemente ein.
        /// </summary>
        private void UsableElements()
        {
            // Every flag below is a boolean lowercased into a C# literal. The optimization mode is
            // an enum, emitted by name.
            var usableElements = position.GeneralStatements.UsableElements;
            sb.AppendLine("UsableElements usableElements = position.GeneralStatements.UsableElements;");
            sb.AppendLine("//verwendbare Elemente");
            sb.AppendLine(string.Format("usableElements.Elements100cm = {0};", usableElements.Elements100cm.ToString().ToLower()));
            sb.AppendLine(string.Format("usableElements.Elements25cm = {0};", usableElements.Elements25cm.ToString().ToLower()));
            sb.AppendLine(string.Format("usableElements.Elements50cm = {0};", usableElements.Elements50cm.ToString().ToLower()));
            sb.AppendLine(string.Format("usableElements.ElementsInfills = {0};", usableElements.ElementsInfills.ToString().ToLower()));
            sb.AppendLine(string.Format("usableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.{0};", usableElements.ElementsCuttingWasteOptimization.ToString()));
            // CustomFitAtLoggiaSides is written only when Endless cutting-waste optimization is
            // chosen and the geometry is Case3. In every other combination the test keeps its
            // default.
            if (usableElements.ElementsCuttingWasteOptimization == EElementsCuttingWasteOptimization.Endless && position.Geometry.GeometryCase== "Case3")
            {
                sb.AppendLine(string.Format("usableElements.CustomFitAtLoggiaSides = {0};", usableElements.CustomFitAtLoggiaSides.ToString().ToLower()));
            }
            // These three GeneralStatements flags are written whenever UsableElements runs. Case
            // 1.3 does not call it, so its test keeps the defaults for them.
            sb.AppendLine(string.Format("position.GeneralStatements.ArrangeInfillsBetweenBearings = {0};", position.GeneralStatements.ArrangeInfillsBetweenBearings.ToString().ToLower()));
            sb.AppendLine(string.Format("position.GeneralStatements.UseEdgeInfills = {0};", position.GeneralStatements.UseEdgeInfills.ToString().ToLower()));
            sb.AppendLine(string.Format("position.GeneralStatements.Statisfy1_3Vrd = {0};", position.GeneralStatements.Statisfy1_3Vrd.ToString().ToLower()));
        }

        /// <summary>
        /// Fügt die Eingaben für Federwerte ein.
        /// </summary>
        protected void SpringConstant()
        {
            // The spring constants sit among the bearing components, not the loads. Cm is read in
            // kNm/rad/m and Cvz in kN/m/m, and the same units are emitted.
            var sc = position.Bearing.GetComponent<SpringConstant>() as SpringConstant;
            sb.AppendLine("SpringConstant sc = position.Bearing.GetComponent<SpringConstant>() as SpringConstant;");
            sb.AppendLine("//Federwerte");
            sb.AppendLine(string.Format("sc.set_Cm(TorsionalStiffness.kNm_rad_m, {0});", sc.get_Cm(TorsionalStiffness.kNm_rad_m)));
            sb.AppendLine(string.Format("sc.set_Cvz(SpringStiffness.kN_m_m, {0});", sc.get_Cvz(SpringStiffness.kN_m_m)));
            // The DefaultValues flag is emitted after the two stiffnesses, so the generated test
            // sets the values first and the flag last.
            sb.AppendLine(string.Format("sc.DefaultValues = {0};", sc.DefaultValues.ToString().ToLower()));
        }

        /// <summary>
        /// Fügt die Eingaben der Einwirkungen der Fälle 2 - 3 ein.
        /// </summary>
        protected virtual void LoadsCase2_3()
        {
            //Einwirkungen
            sb.AppendLine("//Einwirkungen");
            // loads3 is the model object and loads2 the generated local. gSlab is taken from the
            // indexer in kN/m², and the other values come from named getters.
            var loads3 = position.Loads.GetComponent<LoadsCase2To3>() as LoadsCase2To3;
            sb.AppendLine("LoadsCase2To3 loads2 = position.Loads.GetComponent<LoadsCase2To3>() as LoadsCase2To3;");
            sb.AppendLine(string.Format("loads2.set_p(Distributedload.kN_m2, {0});", loads3.get_p(Distributedload.kN_m2)));
            sb.AppendLine(string.Format("loads2.set_gBal(Lineload.kN_m, {0});", loads3.get_gBal(Lineload.kN_m)));
            sb.AppendLine(string.Format("loads2.set_gSlab(Distributedload.kN_m2, {0});", loads3[Distributedload.kN_m2]));
            sb.AppendLine(string.Format("loads2.set_mR(LineMoment.kNm_m, {0});", loads3.get_mR(LineMoment.kNm_m)));
            sb.AppendLine(string.Format("loads2.set_gCover(Distributedload.kN_m2, {0});", loads3.get_gCover(Distributedload.kN_m2)));
            sb.AppendLine(string.Format("loads2.gBalSurrounding = {0};", loads3.gBalSurrounding.ToString().ToLower()));
            sb.AppendLine(string.Format("loads2.gSlabAuto = {0};", loads3.gSlabAuto.ToString().ToLower()));
            //ExtraLineLoadList
            for (int i = 0; i < loads3.ExtraLineLoadList.Count; i++)
            {
                // No Clear is emitted before this loop, so the indices 0, 1 and so on line up with
                // the added entries only if the test's new list starts empty.
                sb.AppendLine(string.Format("//ExtraLineLoad {0}", i));
                sb.AppendLine("loads2.ExtraLineLoadList.Add(new ExtraLineLoad());");
                sb.AppendLine(string.Format("loads2.ExtraLineLoadList[{0}].Direction = ExtraLineLoad.DirectionType.{1};", i, loads3.ExtraLineLoadList[i].Direction));
                sb.AppendLine(string.Format("loads2.ExtraLineLoadList[{0}].set_g(Lineload.kN_m, {1});", i, loads3.ExtraLineLoadList[i].get_g(Lineload.kN_m)));
                sb.AppendLine(string.Format("loads2.ExtraLineLoadList[{0}].set_l(Linear.mm, {1});", i, loads3.ExtraLineLoadList[i].get_l(Linear.mm)));
                sb.AppendLine(string.Format("loads2.ExtraLineLoadList[{0}].set_p(Lineload.kN_m, {1});", i, loads3.ExtraLineLoadList[i].get_p(Lineload.kN_m)));
                // The x coordinate of each extra line load comes from the entry's indexer in
                // millimetres, and y comes from its getter.
                sb.AppendLine(string.Format("loads2.ExtraLineLoadList[{0}].set_x(Linear.mm, {1});", i, loads3.ExtraLineLoadList[i][Linear.mm]));
                sb.AppendLine(string.Format("loads2.ExtraLineLoadList[{0}].set_y(Linear.mm, {1});", i, loads3.ExtraLineLoadList[i].get_y(Linear.mm)));
            }
        }

        /// <summary>
        /// Fügt die Eingaben der Einwirkungen für die Fälle 4 - 6 ein.
        /// </summary>
        protected virtual void LoadsCase4_6()
        {
            //Einwirkungen
            sb.AppendLine("//Einwirkungen");
            // Same layout as LoadsCase2_3 under the local name loads4, again with no Clear before
            // the extra line loads are added.
            var loads4 = position.Loads.GetComponent<LoadsCase4To6>() as LoadsCase4To6;
            sb.AppendLine("LoadsCase4To6 loads4 = position.Loads.GetComponent<LoadsCase4To6>() as LoadsCase4To6;");
            sb.AppendLine(string.Format("loads4.set_p(Distributedload.kN_m2, {0});", loads4.get_p(Distributedload.kN_m2)));
            sb.AppendLine(string.Format("loads4.set_gBal(Lineload.kN_m, {0});", loads4.get_gBal(Lineload.kN_m)));
            sb.AppendLine(string.Format("loads4.set_mR(LineMoment.kNm_m, {0});", loads4.get_mR(LineMoment.kNm_m)));
            sb.AppendLine(string.Format("loads4.set_gCover(Distributedload.kN_m2, {0});", loads4.get_gCover(Distributedload.kN_m2)));
            sb.AppendLine(string.Format("loads4.set_gSlab(Distributedload.kN_m2, {0});", loads4[Distributedload.kN_m2]));
            sb.AppendLine(string.Format("loads4.gSlabAuto = {0};", loads4.gSlabAuto.ToString().ToLower()));
            sb.AppendLine(string.Format("loads4.gBalSurrounding = {0};", loads4.gBalSurrounding.ToString().ToLower()));
            for (int i = 0; i < loads4.ExtraLineLoadList.Count; i++)
            {
                sb.AppendLine(string.Format("//ExtraLineLoad {0}", i));
                sb.AppendLine("loads4.ExtraLineLoadList.Add(new ExtraLineLoad());");
                sb.AppendLine(string.Format("loads4.ExtraLineLoadList[{0}].Direction = ExtraLineLoad.DirectionType.{1};", i, loads4.ExtraLineLoadList[i].Direction));
                sb.AppendLine(string.Format("loads4.ExtraLineLoadList[{0}].set_g(Lineload.kN_m, {1});", i, loads4.ExtraLineLoadList[i].get_g(Lineload.kN_m)));
                sb.AppendLine(string.Format("loads4.ExtraLineLoadList[{0}].set_l(Linear.mm, {1});", i, loads4.ExtraLineLoadList[i].get_l(Linear.mm)));
                sb.AppendLine(string.Format("loads4.ExtraLineLoadList[{0}].set_p(Lineload.kN_m, {1});", i, loads4.ExtraLineLoadList[i].get_p(Lineload.kN_m)));
                sb.AppendLine(string.Format("loads4.ExtraLineLoadList[{0}].set_x(Linear.mm, {1});", i, loads4.ExtraLineLoadList[i][Linear.mm]));
                sb.AppendLine(string.Format("loads4.ExtraLineLoadList[{0}].set_y(Linear.mm, {1});", i, loads4.ExtraLineLoadList[i].get_y(Linear.mm)));
            }
            // This part is optional. If the loads hold no Case5AreaLoadingSectioning, the as-cast
            // gives null and nothing is emitted, so the test keeps its default.
            var loadCase5AreaSectioning = position.Loads.GetComponent<Case5AreaLoadingSectioning>() as Case5AreaLoadingSectioning;
            if (loadCase5AreaSectioning != null)
            {
                sb.AppendLine("Case5AreaLoadingSectioning loadCase5AreaSectioning = position.Loads.GetComponent<Case5AreaLoadingSectioning>() as Case5AreaLoadingSectioning;");
                sb.AppendLine(string.Format("loadCase5AreaSectioning.IsPartialAreaLoading = {0};", loadCase5AreaSectioning.IsPartialAreaLoading.ToString().ToLower()));
            }
        }

        /// <summary>
        /// Fügt die Eingaben für die Teilsicherheitsbeiwerte ein.
        /// </summary>
        protected virtual void PartialSafetyFactor()
        {
            //PartialSafetyFactor
            sb.AppendLine("//Teilsicherheitsbeiwerte");
            // The factors come from the load components. Here DefaultValues is emitted before g
            // and p, the reverse of SpringConstant, and g and p go out as plain numbers.
            var sf = position.Loads.GetComponent<PartialSafetyFactor_gp>() as PartialSafetyFactor_gp;
            sb.AppendLine("PartialSafetyFactor_gp sf = position.Loads.GetComponent<PartialSafetyFactor_gp>() as PartialSafetyFactor_gp;");
            sb.AppendLine(string.Format("sf.DefaultValues = {0};", sf.DefaultValues.ToString().ToLower()));
            sb.AppendLine(string.Format("sf.g = {0};", sf.g));
            sb.AppendLine(string.Format("sf.p = {0};", sf.p));
        }

        /// <summary>
        /// Fügt die Eingaben für den Verschnitt ein.
        /// </summary>
        private void CuttingType()
        {
            sb.AppendLine("//Verschnittoptimierung");
            // Material also emits this assignment, so in Cases 3 to 6 the generated test sets the
            // same cutting type twice with the same value.
            sb.AppendLine(string.Format("position.GeneralStatements.CuttingType = CuttingType.{0};", position.GeneralStatements.CuttingType));
        }

        /// <summary>
        /// Fügt den Input für HTElemente und Transportanker ein.
        /// </summary>
        protected void SpecialElementsInput()
        {
            sb.AppendLine();
            sb.AppendLine("//---- SpecialElements");
            // The HT elements flag is always emitted, whereas the transport anchor flag further
            // down is emitted only when it is true.
            sb.AppendLine("position.SpecialElements.HTElements.HTElements = " + position.SpecialElements.HTElements.HTElements.ToString().ToLower() + ";");
            // The bearing is only used when one of the two flags is set. If no HitBearingBase is
            // found, the as-cast gives null and the Piece check throws only in that situation.
            var bearing = position.Bearing.GetComponent<HitBearingBase>() as HitBearingBase;
            if (position.SpecialElements.HTElements.HTElements)
            {
                if (bearing.Piece == BearingPieceType.Multipiece)
                {
                    sb.AppendLine();
                    sb.AppendLine("//Abstände");
                    // Both HT element lists are cleared even though Y margins are written only for
                    // Case 4.
                    sb.AppendLine("position.SpecialElements.HTElements.XHTElementsParts.Clear();");
                    sb.AppendLine("position.SpecialElements.HTElements.YHTElementsParts.Clear();");
                    sb.AppendLine("HTElementPart newHTElementPart;");
                    sb.AppendLine();
                    sb.AppendLine("//Abstände in X-Richtung");
                    for (int i = 0; i < position.SpecialElements.HTElements.XHTElementsParts.Count; i++)
                    {
                        // A blank line separates consecutive parts. The single local
                        // newHTElementPart is reassigned for each one.
                        if (i > 0)
                            sb.AppendLine();
                        sb.AppendLine("newHTElementPart = new HTElementPart();");
                        sb.AppendLine("position.SpecialElements.HTElements.XHTElementsParts.Add(newHTElementPart);");
                        sb.AppendLine(string.Format("newHTElementPart.set_Margin(Linear.mm, {0});", position.SpecialElements.HTElements.XHTElementsParts[i].get_Margin(Linear.mm)));
                    }
                    // Y margins for HT elements are written only for Case 4, while transport
                    // anchors below accept Case 4 or Case 5.
                    if (position.Geometry.GeometryCase == "Case4")
                    {
                        sb.AppendLine();
                        sb.AppendLine("//Abstände in Y-Richtung");
                        for (int i = 0; i < position.SpecialElements.HTElements.YHTElementsParts.Count; i++)
                        {
                            if (i > 0)
                                sb.AppendLine();
                            sb.AppendLine("newHTElementPart = new HTElementPart();");
                            sb.AppendLine("position.SpecialElements.HTElements.YHTElementsParts.Add(newHTElementPart);");
                            sb.AppendLine(string.Format("newHTElementPart.set_Margin(Linear.mm, {0});", position.SpecialElements.HTElements.YHTElementsParts[i].get_Margin(Linear.mm)));
                        }
                    }
                }
                sb.AppendLine();
                sb.AppendLine("//Belastung");
                // Loads are written in kN and moments in kNm, the same units used to read them
                // from the model.
                sb.AppendLine(string.Format("position.SpecialElements.HTElements.set_LoadsParallelToJoints(Pointload.kN, {0});", position.SpecialElements.HTElements.get_LoadsParallelToJoints(Pointload.kN)));
                sb.AppendLine(string.Format("position.SpecialElements.HTElements.set_LoadsVerticalToJoints(Pointload.kN, {0});", position.SpecialElements.HTElements.get_LoadsVerticalToJoints(Pointload.kN)));
                sb.AppendLine(string.Format("position.SpecialElements.HTElements.set_LiftingMoments(PointMoment.kNm, {0});", position.SpecialElements.HTElements.get_LiftingMoments(PointMoment.kNm)));
                sb.AppendLine(string.Format("position.SpecialElements.HTElements.set_LiftingMomentsY(PointMoment.kNm, {0});", position.SpecialElements.HTElements.get_LiftingMomentsY(PointMoment.kNm)));
                sb.AppendLine();
            }
            if (position.SpecialElements.TransportAnchors.TransportAnchors)
            {
                sb.AppendLine("position.SpecialElements.TransportAnchors.TransportAnchors = " + position.SpecialElements.TransportAnchors.TransportAnchors.ToString().ToLower() + ";");
                if (bearing.Piece == BearingPieceType.Multipiece)
                {
                    sb.AppendLine();
                    sb.AppendLine("//Abstände");
                    sb.AppendLine("position.SpecialElements.TransportAnchors.XTransportAnchorParts.Clear();");
                    sb.AppendLine("position.SpecialElements.TransportAnchors.YTransportAnchorParts.Clear();");
                    sb.AppendLine("TransportAnchorPart newTransportAnchorPart;");
                    sb.AppendLine();
                    sb.AppendLine("//Abstände in X-Richtung");
                    for (int i = 0; i < position.SpecialElements.TransportAnchors.XTransportAnchorParts.Count; i++)
                    {
                        if (i > 0)
                            sb.AppendLine();
                        sb.AppendLine("newTransportAnchorPart = new TransportAnchorPart();");
                        sb.AppendLine("position.SpecialElements.TransportAnchors.XTransportAnchorParts.Add(newTransportAnchorPart);");
                        // The cast binds get_Margin on TransportAnchorPart for the list element,
                        // while the width on the next line is read without that cast.
                        sb.AppendLine(string.Format("newTransportAnchorPart.set_Margin(Linear.mm, {0});", ((TransportAnchorPart)position.SpecialElements.TransportAnchors.XTransportAnchorParts[i]).get_Margin(Linear.mm)));
                        sb.AppendLine(string.Format("newTransportAnchorPart.set_Width(Linear.mm, {0});", position.SpecialElements.TransportAnchors.XTransportAnchorParts[i].get_Width(Linear.mm)));
                    }
                    if (position.Geometry.GeometryCase == "Case4" || position.Geometry.GeometryCase == "Case5")
                    {
                        sb.AppendLine();
                        sb.AppendLine("//Abstände in Y-Richtung");
                        for (int i = 0; i < position.SpecialElements.TransportAnchors.YTransportAnchorParts.Count; i++)
                        {
                            if (i > 0)
                                sb.AppendLine();
                            sb.AppendLine("newTransportAnchorPart = new TransportAnchorPart();");
                            sb.AppendLine("position.SpecialElements.TransportAnchors.YTransportAnchorParts.Add(newTransportAnchorPart);");
                            sb.AppendLine(string.Format("newTransportAnchorPart.set_Margin(Linear.mm, {0});", ((TransportAnchorPart)position.SpecialElements.TransportAnchors.YTransportAnchorParts[i]).get_Margin(Linear.mm)));
                            sb.AppendLine(string.Format("newTransportAnchorPart.set_Width(Linear.mm, {0});", position.SpecialElements.TransportAnchors.YTransportAnchorParts[i].get_Width(Linear.mm)));
                        }
                    }
                }
            }
            sb.AppendLine();
        }

        /// <summary>
        /// Fügt Assert-Methoden für das Testen des Berechnungsergebnisses ein.
        /// </summary>
        protected void Calculation()
        {
            // The generated test installs its position, starts the calculation and busy-waits on
            // IsBusy, so the assertions run only after the calculation reports it is done.
            sb.AppendLine("viewController.Model = position;");
            sb.AppendLine("ICalculation calculation = ApplicationServices.getSingletonService<ICalculation>();");
            sb.AppendLine("IHitSelection hitSelection = ApplicationServices.getSingletonService<IHitSelection>();");
            // The expected values are whatever LayingSelectionList holds when GetTest runs. This
            // method starts no calculation, so the model and the selection must already match for
            // the asserts to describe this position.
            var hitSelection = m_serviceContainer.GetService<IHitSelection>();
            sb.AppendLine("calculation.Start();");
            sb.AppendLine("while (calculation.IsBusy) {/*..wait*/ }");
            // The count is asserted first, so a differing number of laying sections fails before
            // any index into the list is used.
            sb.AppendLine(string.Format("Assert.AreEqual({0}, hitSelection.LayingSelectionList.Count);", hitSelection.LayingSelectionList.Count));

            for (int iLayingSection = 0; iLayingSection < hitSelection.LayingSelectionList.Count; iLayingSection++)
            {
                var layingSection = hitSelection.LayingSelectionList[iLayingSection];
                // Each laying section gets its own brace block, which lets the generated code
                // declare the local layingSection once per section.
                sb.AppendLine("{");
                sb.AppendLine(string.Format("ILayingSection layingSection = hitSelection.LayingSelectionList[{0}];", iLayingSection));
                sb.AppendLine(string.Format("Assert.IsNotNull(layingSection);"));

                for (int iElement = 0; iElement < layingSection.ElementList.Count; iElement++)
                {
                    // The first matching interface wins, in the order IHit2Element, IHTElement,
                    // IScElement. An element matching none gets no asserts, and the test does not
                    // check how many elements a section has.
                    if (layingSection.ElementList[iElement].Element is IHit2Element)
                        Append_IHit2Element(layingSection.ElementList[iElement].Element as IHit2Element, iElement, layingSection);
                    else if (layingSection.ElementList[iElement].Element is IHTElement)
                        Append_IHTElement(layingSection.ElementList[iElement].Element as IHTElement, iElement, layingSection);
                    else if (layingSection.ElementList[iElement].Element is IScElement)
                        Append_IScElement(layingSection.ElementList[iElement].Element as IScElement, iElement, layingSection);
                }

                sb.AppendLine("}");
            }
        }

        /// <summary>
        /// Each element's asserts sit in their own brace block so that the local element can be
        /// redeclared. Doubles are compared with a tolerance of 0.00001, strings are quoted, and
        /// booleans are lowercased.
        /// </summary>
        private void Append_IHit2Element(IHit2Element element, int elementListIndex, ILayingSection layingSection)
        {
            sb.AppendLine("{");
            sb.AppendLine(string.Format("IHit2Element element = layingSection.ElementList[{0}].Element as IHit2Element;", elementListIndex));
            // The placeholders are reversed: {1} is the value and {0} the index. For index 2 with
            // 3 inner entries the output is Assert.AreEqual(3,
            // layingSection.ElementList[2].ElementList.Count);.
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].ElementList.Count);", elementListIndex, layingSection.ElementList[elementListIndex].ElementList.Count));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].xStart, 0.00001);", elementListIndex, layingSection.ElementList[elementListIndex].xStart));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].xEnd, 0.00001);", elementListIndex, layingSection.ElementList[elementListIndex].xEnd));

            if (element != null)
            {
                sb.AppendLine(string.Format("Assert.IsNotNull(element);"));
                // Text values are placed between quotes as they are, and each numeric result is
                // paired with the same tolerance in the emitted assert.
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.Type);", element.Type));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Is1_3VRdStatisfied); ", element.Is1_3VRdStatisfied.ToString().ToLower()));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.allow_Mminus, 0.00001);", element.allow_Mminus));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.allow_Vplus, 0.00001);", element.allow_Vplus));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.ArticleNumber);", element.ArticleNumber));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.h, 0.00001);", element.h));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Length, 0.00001);", element.Length));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.LoadFactor, 0.00001);", element.LoadFactor));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.MainType);", element.MainType));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.Position);", element.Position));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.unit_M);", element.unit_M));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.unit_V);", element.unit_V));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_M, 0.00001);", element.utiliz_M));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_V, 0.00001);", element.utiliz_V));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Weight, 0.00001);", element.Weight));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.IsMedVedRatioSuccess);", element.IsMedVedRatioSuccess.ToString().ToLower()));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.LimitMedVedRatio, 0.00001);", element.LimitMedVedRatio));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Med_Ratio, 0.00001);", element.Med_Ratio));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.MedVedRatio, 0.00001);", element.MedVedRatio));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Ved_Ratio, 0.00001);", element.Ved_Ratio));
            }

            sb.AppendLine("}");
        }

        /// <summary>
        /// Quantities are read here with get_Value in a fixed unit, and the generated code reads
        /// them with the indexer in the same unit, so both sides compare kN or kNm values.
        /// </summary>
        private void Append_IHTElement(IHTElement element, int elementListIndex, ILayingSection layingSection)
        {
            sb.AppendLine("{");
            sb.AppendLine(string.Format("IHTElement element = layingSection.ElementList[{0}].Element as IHTElement;", elementListIndex));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].ElementList.Count);", elementListIndex, layingSection.ElementList[elementListIndex].ElementList.Count));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].xStart, 0.00001);", elementListIndex, layingSection.ElementList[elementListIndex].xStart));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].xEnd, 0.00001);", elementListIndex, layingSection.ElementList[elementListIndex].xEnd));

            if (element != null)
            {
                sb.AppendLine(string.Format("Assert.IsNotNull(element);"));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.Type);", element.Type));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.HRdParallel[Pointload.kN], 0.00001);", element.HRdParallel.get_Value(Pointload.kN)));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.HRdPerpendicular[Pointload.kN], 0.00001);", element.HRdPerpendicular.get_Value(Pointload.kN)));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.MRd[PointMoment.kNm], 0.00001);", element.MRd.get_Value(PointMoment.kNm)));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.ArticleNumber);", element.ArticleNumber));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.h, 0.00001);", element.h));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Length, 0.00001);", element.Length));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.LoadFactor, 0.00001);", element.LoadFactor));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.MainType);", element.MainType));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.Position);", element.Position));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_HII, 0.00001);", element.utiliz_HII));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_HL, 0.00001);", element.utiliz_HL));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_M, 0.00001);", element.utiliz_M));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Weight, 0.00001);", element.Weight));
                // The static forces are emitted with the same unit pairing as the resistances
                // above them.
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.StaticForces.HSd_parallel[Pointload.kN], 0.00001);", element.StaticForces.HSd_parallel.get_Value(Pointload.kN)));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.StaticForces.HSd_perpendicular[Pointload.kN], 0.00001);", element.StaticForces.HSd_perpendicular.get_Value(Pointload.kN)));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.StaticForces.MSd[PointMoment.kNm], 0.00001);", element.StaticForces.MSd.get_Value(PointMoment.kNm)));
            }

            sb.AppendLine("}");
        }

        /// <summary>
        /// Same block layout as the other element writers. Each moment and shear resistance assert
        /// carries a trailing comment naming its unit.
        /// </summary>
        private void Append_IScElement(IScElement element, int elementListIndex, ILayingSection layingSection)
        {
            sb.AppendLine("{");
            sb.AppendLine(string.Format("IScElement element = layingSection.ElementList[{0}].Element as IScElement;", elementListIndex));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].ElementList.Count);", elementListIndex, layingSection.ElementList[elementListIndex].ElementList.Count));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].xStart, 0.00001);", elementListIndex, layingSection.ElementList[elementListIndex].xStart));
            sb.AppendLine(string.Format("Assert.AreEqual({1}, layingSection.ElementList[{0}].xEnd, 0.00001);", elementListIndex, layingSection.ElementList[elementListIndex].xEnd));

            if (element != null)
            {
                sb.AppendLine(string.Format("Assert.IsNotNull(element);"));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.Type);", element.Type));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.allow_Mplus[PointMoment.kNm], 0.00001); //kNm", element.allow_Mplus.get_Value(PointMoment.kNm)));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.allow_Mminus[PointMoment.kNm], 0.00001); //kNm", element.allow_Mminus.get_Value(PointMoment.kNm)));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.allow_Vplus[Pointload.kN], 0.00001); //kN", element.allow_Vplus.get_Value(Pointload.kN)));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.ArticleNumber);", element.ArticleNumber));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.h, 0.00001);", element.h));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Length, 0.00001);", element.Length));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.LoadFactor, 0.00001);", element.LoadFactor));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.MainType);", element.MainType));
                sb.AppendLine(string.Format("Assert.AreEqual(\"{0}\", element.Position);", element.Position));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_Vplus, 0.00001);", element.utiliz_Vplus));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_V, 0.00001);", element.utiliz_V));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_Mplus, 0.00001);", element.utiliz_Mplus));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_Mminus, 0.00001);", element.utiliz_Mminus));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.utiliz_M, 0.00001);", element.utiliz_M));
                sb.AppendLine(string.Format("Assert.AreEqual({0}, element.Weight, 0.00001);", element.Weight));
            }
            sb.AppendLine("}");
        }

        /// <summary>
        /// Emits one setter call per public property of obj. For example, a property Name with one
        /// MeasurementUnit&lt;Linear&gt; index and value 250 gives //Name and then
        /// objName.set_Name(Linear.cm, 250);.
        /// </summary>
        private void setProperties(object obj, string objName)
        {
            var t = obj.GetType();
            var properties = t.GetProperties();
            foreach (var p in properties)
            {
                // Each index parameter gets a default unit from getDefaultValueOf. A parameter of
                // any other type receives null, which getStringOf renders as an empty argument.
                var indexParameters = p.GetIndexParameters();
                var indexParameter = new object[indexParameters.Length];
                for (int i = 0; i < indexParameters.Length; i++)
                {
                    indexParameter[i] = getDefaultValueOf(indexParameters[i].ParameterType);
                }
                // The value is read with those same default units, so the emitted number and the
                // emitted unit always belong together.
                var value = p.GetValue(obj, indexParameter);
                // Every public property needs a public setter: GetSetMethod returns null
                // otherwise, and reading its Name then throws.
                var setMethod = p.GetSetMethod();
                var name = p.Name;
                
                sb.AppendLine("//" + name);
                // Emits the setter's own method name, such as set_Name, followed by the index
                // arguments in declaration order.
                sb.Append(string.Format("{0}.{1}(", objName, setMethod.Name));
                for (int i = 0; i < indexParameter.Length; i++)
                {
                    sb.Append(getStringOf(indexParameter[i]));
                    if (i + 1 < indexParameter.Length)
                    { sb.Append(", "); }
                }
                // The separator between the index arguments and the value is written only when the
                // property is indexed.
                if (indexParameter.Length > 0)
                { sb.Append(", "); }
                // The value is written with its plain ToString. A null value leaves nothing
                // between the parentheses, and enums get no type prefix, unlike in the
                // hand-written writers.
                sb.Append((value != null ? value.ToString() : null) + ");");
                sb.AppendLine();
            }

        }

        /// <summary>
        /// Only three unit types get a default. Lengths come out in centimetres here, while the
        /// hand-written writers use millimetres, so reflected lengths appear in cm in the test.
        /// </summary>
        protected object getDefaultValueOf(Type type)
        {
            if (type == typeof(MeasurementUnit<LineMoment>)) { return LineMoment.kNm_m; }
            else if (type == typeof(MeasurementUnit<Lineload>)) { return Lineload.kN_m; }
            else if (type == typeof(MeasurementUnit<Linear>)) { return Linear.cm; }
            else { return null; }
        }

        protected string getStringOf(object obj)
        {
            if (obj is MeasurementUnit)
            {
                // The cast is needed so that overload resolution picks the MeasurementUnit
                // overload; without it this call would bind to this method again.
                return getStringOf((MeasurementUnit)obj);
            }
            else
            {
                // Any other object is written with ToString, and null becomes an empty string.
                return (obj != null) ? obj.ToString() : string.Empty;
            }
        }

        /// <summary>
        /// Turns a unit into a C# expression naming the static field that holds it, or into its
        /// Symbol when no such field is found.
        /// </summary>
        protected string getStringOf(MeasurementUnit unit)
        {
            var t = unit.GetType();
            if (t.IsGenericType)
            {
                // For MeasurementUnit<Linear> this is Linear, whose public static fields are then
                // searched for a unit with the same symbol.
                t = unit.GetType().GetGenericArguments()[0];
                var fields = t.GetFields(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
                foreach (var f in fields)
                {
                    // IsSubclassOf excludes fields typed exactly as MeasurementUnit and keeps only
                    // fields of derived types.
                    if (f.FieldType.IsSubclassOf(typeof(MeasurementUnit)))
                    {
                        // Symbols are compared ordinally and the first match wins. Reflection does
                        // not guarantee field order, so two fields sharing a symbol could yield
                        // either name.
                        if (string.Equals(((MeasurementUnit)f.GetValue(null)).Symbol, unit.Symbol))
                        {
                            return string.Format("{0}.{1}", t.Name,f.Name);
                        }
                    }
                }
            }
            // This is the fallback for non-generic units or when no field matches. The bare symbol
            // is then written in place of a Type.Field reference.
            return unit.Symbol;
        }
    }
}
