/*
 * Checks the C# test text that the test writer service produces for a position shown in the
 * process-wide view controller. NewPosition builds a Case2 position with a design code and
 * concrete. ShowInView makes that position the controller's model, which the writer and the
 * strategy factory read when they produce text. A test must call it before asking for text. The
 * written test text then carries the position's input: the geometry in its units, the
 * usable-element and bearing settings, and the element count from the registered selection.
 */
using System;
using System.Collections.Generic;
using HIT.Contract;
using HIT.Project;
using HIT.Services;
using HIT.TestWriter;
using Moq;
using SellaVia.Common;
using SellaVia.Measurement;
using SellaVia.TestWriter.Contracts;
using Xunit;

namespace HIT.Tests.TestWriter
{
    /// <summary>
    /// Registered in the tests' Services config under IHitSelection (019 is not in the build): a
    /// selection without laying sections, so the written test asserts no elements.
    /// </summary>
    public class EmptySelectionFactory : IServiceFactory
    {
        public IService CreateService()
        {
            // Moq's expression form sets LayingSelectionList to return an empty list, so the
            // written test expects a count of 0.
            return Mock.Of<IHitSelection>(s => s.LayingSelectionList == new List<ILayingSection>());
        }
    }

    /// <summary>The view controller's model is process-wide, so these tests run apart from the others.</summary>
    [CollectionDefinition("ViewControllerModel", DisableParallelization = true)]
    public class ViewControllerModelCollection { }

    /// <summary>044's test writer as the program gets it from the Services section.</summary>
    [Collection("ViewControllerModel")]
    public class TestWriterServiceTests
    {
        /// <summary>
        /// Concrete and slab concrete always come from the first concrete of the "DIN 1045-1 HIT2"
        /// code, whatever designCode is passed. That gives a position under an unknown code a
        /// concrete too.
        /// </summary>
        private static HitPosition NewPosition(string designCode)
        {
            var position = new HitPosition { Position = "B 1.2" };
            position.GeneralStatements.DesignCode = designCode;
            position.Geometry.GeometryCase = "Case2";
            // Both casts need the registered design code service to be a HITDesignCode whose
            // GetCode returns a DesignCode. Otherwise an InvalidCastException is thrown.
            var code = (DesignCode)((HITDesignCode)ApplicationServices.getSingletonService<IDesignCodeService>()).GetCode("DIN 1045-1 HIT2");
            position.GeneralStatements.Concrete = code.Concrete[0];
            position.GeneralStatements.ConcreteSlab = code.Concrete[0];
            return position;
        }

        private static IViewController ShowInView(HitPosition position)
        {
            var viewController = ApplicationServices.getSingletonService<IViewController>();
            viewController.Enabled = true;
            viewController.Model = position;
            // The controller is returned so that a caller can detach from it what it attached.
            return viewController;
        }

        [Fact]
        public void AFinishedCalculationRaisesWriteTestAndTheTestSetsThePositionsInput()
        {
            var position = NewPosition("DIN 1045-1 HIT2");
            // 220 mm is expected back as 22, because it is written in cm.
            position.Geometry.GetComponentObject<hHitGeometry>()[Linear.mm] = 220;
            var geometry = position.Geometry.GetComponentObject<Case2SlabGeometrie>();
            // The Case2 indexer sets the width, written as set_B. The same object cast to its base
            // CaseSlabGeomerie reaches a different indexer, written as set_nomC, so the cast
            // decides which property gets 35.
            geometry[Linear.mm] = 4500;
            ((CaseSlabGeomerie)geometry)[Linear.mm] = 35;
            ShowInView(position);
            var writer = ApplicationServices.getSingletonService<ITestWriterService>();
            string test = null;
            // The handler stores the text at the moment WriteTest is raised, so the test sees what
            // the writer produced in reaction to the calculation.
            EventHandler handler = (s, e) => test = writer.GetTest();
            writer.WriteTest += handler;
            try
            {
                // Mock.Get works only because the registered ICalculation is a Moq mock. Raising
                // Calculated is what makes the writer raise WriteTest before the asserts run.
                Mock.Get(ApplicationServices.getSingletonService<ICalculation>()).Raise(c => c.Calculated += null, EventArgs.Empty);
            }
            finally
            {
                // Removing the handler in finally stops the singleton writer from calling this
                // test's closure in later tests.
                writer.WriteTest -= handler;
            }

            Assert.NotNull(test);
            Assert.StartsWith("[TestMethod]", test);
            // The name combines the design code and the position "B 1.2", with spaces, hyphens and
            // dots turned into underscores or dropped: "DIN 1045-1 HIT2" gives HIT2_DIN1045_1 and
            // "B 1.2" gives B_1_2.
            Assert.Contains("public void HIT2_DIN1045_1Test_B_1_2()", test);
            Assert.Contains("position.Geometry.GeometryCase = \"Case2\";", test);
            Assert.Contains("position.GeneralStatements.DesignCode = \"DIN 1045-1 HIT2\";", test);
            // hHit's properties are written by reflection in cm.
            Assert.Contains("hHit.set_hHIT(Linear.cm, 22);", test);
            Assert.Contains("geo2.set_B(Linear.mm, 4500);", test);
            Assert.Contains("geo2.set_nomC(Linear.mm, 35);", test);
            Assert.Contains("Assert.AreEqual(0, hitSelection.LayingSelectionList.Count);", test);
        }

        [Fact]
        public void ACase3TestKeepsWidthAndCantileverApartAndWritesMultipieceBearingParts()
        {
            var position = NewPosition("DIN 1045-1 HIT2");
            position.Geometry.GeometryCase = "Case3";
            // Through its Case2 base the Case3 geometry takes the width (set_B 4500), and through
            // its own indexer it takes the cantilever (set_Lk 1200), so the two values stay apart.
            var geometry = position.Geometry.GetComponentObject<Case3SlabGeometrie>();
            ((Case2SlabGeometrie)geometry)[Linear.mm] = 4500;
            geometry[Linear.mm] = 1200;
            position.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.Endless;
            position.GeneralStatements.UsableElements.CustomFitAtLoggiaSides = true;
            var bearing = (HitBearingCase3)position.Bearing.GetComponent<HitBearingCase3>();
            // In a multipiece bearing each part is written by its index, as XBearingParts[0] with
            // x0 500 mm. No bearing side length line is expected.
            bearing.Piece = BearingPieceType.Multipiece;
            var part = new BearingPart();
            part.set_x0(Linear.mm, 500);
            bearing.XBearingParts.Add(part);
            ShowInView(position);

            // GetTest is called directly, with no calculation event.
            var test = ApplicationServices.getSingletonService<ITestWriterService>().GetTest();

            Assert.Contains("geo3.set_B(Linear.mm, 4500);", test);
            Assert.Contains("geo3.set_Lk(Linear.mm, 1200);", test);
            // Custom fit at the loggia sides is offered for endless elements in case 3 only.
            Assert.Contains("usableElements.CustomFitAtLoggiaSides = true;", test);
            Assert.Contains("bearing3.XBearingParts[0].set_x0(Linear.mm, 500);", test);
            Assert.DoesNotContain("set_BearingSideLength", test);
        }

        [Fact]
        public void TheStrategyFollowsTheDesignCodeAndAnUnknownCodeWritesNothing()
        {
            var position = NewPosition("DIN 1045-1");
            var viewController = ShowInView(position);
            // The factory is built over the application's service provider instead of being
            // fetched as a service. The finally block detaches it from the process-wide controller
            // so it does not outlive the test.
            var factory = new TestWriterStrategyFactory((IServiceProvider)ApplicationServices.GetInstance());
            try
            {
                // "DIN 1045-1" without HIT2 selects no strategy, so the text is empty.
                Assert.Equal(string.Empty, factory.GetTest());

                // The design code is changed on the shown position without showing it again. The
                // next GetTest already follows it, so the factory reads the code on each call.
                position.GeneralStatements.DesignCode = "SIA 262 HIT2";
                var test = factory.GetTest();
                Assert.Contains("public void HIT2_SIA_262Test_B_1_2()", test);
                // The SIA strategy adds its own partial safety factors.
                Assert.Contains("PartialSafetyFactor_SIA sf =", test);
            }
            finally
            {
                viewController.Detach(factory);
            }
        }
    }
}
