using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Threading;
using FentaVan.Calculation;
using HIT.Contract;
using HIT.Printing.Fem;
using HIT.Project;
using HIT.Services;
using Moq;
using SellaVia.Common;
using SellaVia.FEM;
using SellaVia.Measurement;
using SellaVia.ViewGraphic;
using Xunit;

namespace HIT.Tests.FemPrint
{
    /// <summary>The FEM engine keeps its model in singletons, so these tests run one after another.</summary>
    [CollectionDefinition("FEM", DisableParallelization = true)]
    public class FemCollection
    {
    }

    /// <summary>043's FEM diagrams of the result printout, as 042 asks for them.</summary>
    [Collection("FEM")]
    public class FemGraphicFactoryTests : IDisposable
    {
        private readonly CultureInfo culture = Thread.CurrentThread.CurrentCulture;

        public FemGraphicFactoryTests()
        {
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        }

        public void Dispose()
        {
            Thread.CurrentThread.CurrentCulture = culture;
        }

        /// <summary>
        /// A 4 m x 2 m slab on spring bearings along its two long edges (y = 0 and y = 2), loaded
        /// with 10 kN/m² and combined as 1.35*L1.
        /// </summary>
        private static FemBearing SolveSlab(Action<FemBearingList, FiniteElemente> addBearings = null)
        {
            var modeling = FemModeling.GetInstance();
            var fem = FiniteElemente.GetInstance();
            modeling.Clear();
            modeling.SetNewRectangleSlab(4.0, 2.0);
            fem.SetNewMaterial(20);
            var bearings = FemBearingList.GetInstance();
            var front = new FemBearing { TYP = FemBearing.eTypeLager.Moment };
            var back = new FemBearing { TYP = FemBearing.eTypeLager.Moment };
            for (var j = 1; j <= fem.nKx; j++)
            {
                front.Add((j - 1) * fem.nKy + 1);
                back.Add(j * fem.nKy);
            }
            bearings.Bearing.Add(front);
            bearings.Bearing.Add(back);
            addBearings?.Invoke(bearings, fem);
            modeling.SetAreaLoad(1, 10.0, "Eigengewicht", "g");
            ILoadCombination combination = new FentaVan.Calculation.LoadCombination();
            combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.35));
            bearings.CombinationRules.Add(new SellaVia.Calculation.LoadCombinationObjectTree("1.35*L1", combination));
            modeling.Calculation();
            return front;
        }

        /// <summary>An element of type HIT-MV 80 with its capacity and the values at its governing utilisation.</summary>
        private static IHit2Element Element(double vRd, double vEd, double utilV, double mRd, double mEd, double utilM, string mainType = "MV")
        {
            var element = new Mock<IHit2Element>();
            element.SetupGet(e => e.Type).Returns("HIT-MV 80");
            element.SetupGet(e => e.MainType).Returns(mainType);
            element.SetupGet(e => e.allow_Vplus).Returns(40);
            element.SetupGet(e => e.allow_Vminus).Returns(-10);
            element.SetupGet(e => e.allow_Mplus).Returns(5);
            element.SetupGet(e => e.allow_Mminus).Returns(-30);
            element.SetupGet(e => e.VRes_to_utiliz_V).Returns(vRd);
            element.SetupGet(e => e.V_to_utiliz_V).Returns(vEd);
            element.SetupGet(e => e.utiliz_V).Returns(utilV);
            element.SetupGet(e => e.MRes_to_utiliz_M).Returns(mRd);
            element.SetupGet(e => e.M_to_utiliz_M).Returns(mEd);
            element.SetupGet(e => e.utiliz_M).Returns(utilM);
            return element.Object;
        }

        /// <summary>One laying section along x from 0, its elements 1000 mm each from 500 mm on; legend position "1".</summary>
        private static IHitSelection Selection(params IHit2Element[] elements)
        {
            var selected = elements.Select((element, i) =>
            {
                var item = new Mock<ISelectableHitElement>();
                item.SetupGet(s => s.Element).Returns(element);
                item.SetupGet(s => s.xStart).Returns(500 + 1000 * i);
                item.SetupGet(s => s.xEnd).Returns(1500 + 1000 * i);
                return item.Object;
            }).ToList();
            var section = new Mock<ILayingSection>();
            section.SetupGet(s => s.Direction).Returns("x");
            section.SetupGet(s => s.StartPoint).Returns(new PointF(0, 0));
            section.SetupGet(s => s.ElementList).Returns(selected);
            var sum = new Mock<IHitSumElements>();
            sum.SetupGet(s => s.Type).Returns("HIT-MV 80");
            sum.SetupGet(s => s.Position).Returns("1");
            var selection = new Mock<IHitSelection>();
            selection.SetupGet(s => s.LayingSelectionList).Returns(new List<ILayingSection> { section.Object });
            selection.SetupGet(s => s.PosElementList).Returns(new List<IHitSumElements> { sum.Object });
            return selection.Object;
        }

        /// <summary>The graphics of a Case 2 position whose slab is b mm wide, as 042 asks for them.</summary>
        private static List<IFemPrintGraphic> CreateGraphics(double b, IHitSelection selection)
        {
            var position = new HitPosition { Text = "FEM" };
            position.GeneralStatements.DesignCode = "DIN 1045-1 HIT2";
            position.Geometry.GeometryCase = "Case2";
            position.Geometry.GetComponentObject<Case2SlabGeometrie>()[Linear.mm] = b;
            return CreateGraphics(position, selection);
        }

        private static List<IFemPrintGraphic> CreateGraphics(HitPosition position, IHitSelection selection)
        {
            var factory = new FemGraphicFactory(Services);
            var parameters = factory.CreateViewportParameters(false, false, new Font(FontFamily.GenericSansSerif, 8));
            return factory.CreateGraphics(position, selection, parameters).ToList();
        }

        private static IServiceProvider Services => (IServiceProvider)ApplicationServices.GetInstance();

        private static IHitMeasurementService Units => (IHitMeasurementService)Services.GetService(typeof(IMeasureUnitService));

        /// <summary>The max labels of the graphic's first curve: x (in cm) and text.</summary>
        private static List<(double X, string Text)> FirstCurveMaxLabels(IFemPrintGraphic graphic, int count) =>
            Parts<vp_Text>((vp_PartPicture)graphic).Where(t => t.Color == Color.Green).Where((t, i) => i % 2 == 0).Take(count)
                .Select(t => (Math.Round(t.InsertPoint.X, 3), t.ContentText)).ToList();

        private static IEnumerable<T> Parts<T>(vp_PartPicture picture) =>
            picture.Collection.OfType<vp_PartPicture>().SelectMany(Parts<T>).Concat(picture.Collection.OfType<T>());

        /// <summary>
        /// Case 2: the vEd diagram draws the front bearing's combined reactions at its nodes (x in
        /// cm) and the element's capacity band from 50 to 150 cm, 40 above and 10 below the base
        /// line; the mEd diagram follows; printed into a bitmap the diagram puts ink.
        /// </summary>
        [Fact]
        public void Case2_DiagramsFollowTheBearingForcesOverTheElementCapacity()
        {
            var front = SolveSlab();
            var graphics = CreateGraphics(4000, Selection(Element(40, 20, 0.5, -30, -6, 0.2)));

            Assert.Equal(2, graphics.Count);
            var vEd = graphics[0];
            Assert.StartsWith("vEd: max = ", vEd.Header);
            Assert.StartsWith("mEd: max = ", graphics[1].Header);
            Assert.Equal("1", vEd.Legend.Single().Position);
            Assert.StartsWith("1x HIT-MV 80   vRd = 40 ", vEd.Legend.Single().Marking);

            // The labels of the first curve: each node's enveloped reaction at its x in cm.
            var fem = FiniteElemente.GetInstance();
            var expected = Enumerable.Range(0, front.Count).Select(i => (
                Math.Round(fem.Knoten(front.get_KnotenNr(i + 1)).X * 100, 3),
                Math.Round(Lineload.Convert(front.CombinationValueList["Vz_m"].Ex.get_Note(i).Max, Lineload.kN_m, Units.LineloadUnit), 3).ToString("0.00"))).ToList();
            Assert.True(expected.Count > 2 && expected.All(e => e.Item2 != "0.00"));
            Assert.Equal(expected, FirstCurveMaxLabels(vEd, expected.Count));

            var band = Parts<vp_Rectangle>((vp_PartPicture)vEd).Single().Bounds;
            Assert.Equal(50, band.Left, 3);
            Assert.Equal(150, band.Right, 3);
            Assert.Equal(-4, band.Bottom / band.Top, 3);

            using (var bitmap = new Bitmap(400, 300))
            using (var g = Graphics.FromImage(bitmap))
            {
                g.Clear(Color.White);
                vEd.SetBounds(new RectangleF(10, 10, 380, 280));
                vEd.Print(g);
                var ink = 0;
                for (var x = 0; x < bitmap.Width; x++)
                    for (var y = 0; y < bitmap.Height; y++)
                        if (bitmap.GetPixel(x, y).ToArgb() != Color.White.ToArgb()) ink++;
                Assert.True(ink > 100);
            }
        }

        /// <summary>
        /// A later element of the same type with a higher utilisation gives the legend row its
        /// resistance (not the force it carries) and its utilisation.
        /// </summary>
        [Fact]
        public void Legend_ShowsTheResistanceOfTheMostUtilisedElementOfAType()
        {
            SolveSlab();
            var graphics = CreateGraphics(4000, Selection(Element(40, 20, 0.5, -30, -6, 0.2), Element(-10, -8, 0.8, 5, 4.5, 0.9)));

            Assert.Equal($"2x HIT-MV 80   vRd = -10 {Units.LineloadUnit.Symbol}  (80.00%)", graphics[0].Legend.Single().Marking);
            Assert.Equal($"2x HIT-MV 80   mRd = 5 {Units.LineMomentUnit.Symbol}  (90.00%)", graphics[1].Legend.Single().Marking);
        }

        /// <summary>
        /// A bearing reaching past the diagram (the slab 3.80 m wide, the model 4 m long) is
        /// squeezed from the last node more than 0.2 m inside the edge, so its curve ends on the edge.
        /// </summary>
        [Fact]
        public void Case2_ABearingLongerThanTheDiagramIsSqueezedOntoIt()
        {
            var front = SolveSlab();
            var labels = FirstCurveMaxLabels(CreateGraphics(3800, Selection(Element(40, 20, 0.5, -30, -6, 0.2)))[0], front.Count);

            Assert.Equal(0, labels.First().X);
            Assert.Equal(380, labels.Last().X);
            Assert.Equal(labels.Select(l => l.X).OrderBy(x => x), labels.Select(l => l.X));
            Assert.Equal(front.Count, labels.Select(l => l.X).Distinct().Count());
        }

        /// <summary>
        /// Case 3, one piece: at x = 0 a y line bearing comes before a point bearing; the point
        /// bearing's reaction, spread over the 0.5 m bearing side, is drawn over the y section.
        /// </summary>
        [Fact]
        public void Case3_APointBearingAfterALineBearingIsSpreadOverTheSection()
        {
            var line = new FemBearing { TYP = FemBearing.eTypeLager.Pressure };
            var point = new FemBearing { TYP = FemBearing.eTypeLager.Punktlager };
            SolveSlab((bearings, fem) =>
            {
                var mid = (fem.nKy + 1) / 2;
                for (var i = 2; i < mid; i++)
                    line.Add(i);
                point.Add(mid);
                bearings.Bearing.Add(line);
                bearings.Bearing.Add(point);
            });

            var section = new Mock<ILayingSection>();
            section.SetupGet(s => s.Direction).Returns("y");
            section.SetupGet(s => s.StartPoint).Returns(new PointF(0, 500));
            section.SetupGet(s => s.EndPoint).Returns(new PointF(0, 1500));
            section.SetupGet(s => s.ElementList).Returns(new List<ISelectableHitElement>());
            var selection = Mock.Of<IHitSelection>(s => s.LayingSelectionList == new List<ILayingSection> { section.Object } && s.PosElementList == new List<IHitSumElements>());
            var position = new HitPosition { Text = "FEM" };
            position.GeneralStatements.DesignCode = "DIN 1045-1 HIT2";
            position.Geometry.GeometryCase = "Case3";
            position.Geometry.GetComponentObject<Case3SlabGeometrie>().set_L(Linear.mm, 2000);
            position.Bearing.GetComponentObject<HitBearingCase3>().set_BearingSideLength(Linear.mm, 500);
            var graphics = CreateGraphics(position, selection);

            var vz = Math.Round(Lineload.Convert(point.CombinationValueList["Vz"].Ex.get_Note(0).Max / 0.5, Lineload.kN_m, Units.LineloadUnit), 3);
            var labels = FirstCurveMaxLabels(graphics[2], line.Count + 2).Skip(line.Count).ToList();
            Assert.Equal(new[] { (50d, vz.ToString("0.00")), (150d, vz.ToString("0.00")) }, labels);
        }

        /// <summary>A laying section mixing fillers (FK) with other elements gives both diagrams the filler hint.</summary>
        [Fact]
        public void Case2_ASectionWithFillersAmongElementsCarriesTheFillerHint()
        {
            SolveSlab();
            var graphics = CreateGraphics(4000, Selection(Element(40, 20, 0.5, -30, -6, 0.2), Element(40, 20, 0.5, -30, -6, 0.2, "FK")));

            Assert.All(graphics, g => Assert.StartsWith("Die Schnittgrößen im Bereich des Auffüllers", g.Hints.Single()));
        }
    }
}
