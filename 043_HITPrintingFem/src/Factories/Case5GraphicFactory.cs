/*
 * Builds the printed FEM diagrams for a case-5 slab in both the X and Y directions, each returned
 * as a v graphic and an m graphic with a shared height scale. The X path fits the FE bearing nodes
 * onto a width derived from three geometry values, then shifts the force positions by the X
 * bearing offset. The Y path uses Case5YCompressor, which both compresses the bearings and
 * supplies the diagram width. It then draws with the case-5-specific force and capacity
 * generators. Both paths add FK and HT hints to each graphic when a matching mixed laying section
 * is present.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using SellaVia.Measurement;

using HIT.Contract;
using HIT.Printing.Fem.Factories.Calc;
using HIT.Printing.Fem.Generators;
using HIT.Printing.Fem.ViewGraphic;
using HIT.Project;

namespace HIT.Printing.Fem.Factories {
    internal sealed class Case5GraphicFactory : AbstractCaseGraphicFactory {
        public Case5GraphicFactory(IServiceProvider serviceContainer) : base(serviceContainer) { }

        /// <summary>
        /// The width is the Case2SlabGeometrie-typed indexer value minus the Case5SlabGeometrie
        /// indexer value minus the truncated insulating width, all in mm. For example, 2000 − 500 −
        /// 80 gives 1420 mm.
        /// </summary>
        protected override Linear GetDiagramWidthX(HitPosition position) {
            Case5SlabGeometrie geo = position.Geometry.GetComponentObject<Case5SlabGeometrie>();
            var slabWidth = ((Case2SlabGeometrie) geo)[Linear.mm];
            var obstacleWidth = geo[Linear.mm];
            int insulationWidthOnBuilding = (int) position.GeneralStatements.InsulatingWidth;
            return Linear.Create(slabWidth - obstacleWidth - insulationWidthOnBuilding, Linear.mm);
        }

        /// <summary>
        /// Only laying sections marked "x" take part, compared without regard to case.
        /// </summary>
        protected override IEnumerable<IFemPrintGraphic> GetXGraphics(HitPosition position, IHitSelection selection, SellaVia.ViewGraphic.vp_Viewport viewport) {
            if ((selection?.LayingSelectionList) == null)
                return Enumerable.Empty<IFemPrintGraphic>();

            var bearings = GetFeBearingsX(position).ToList();
            var layingsections = selection.LayingSelectionList
                                          .Where(ls => ls.Direction.ToLower() == "x");
            var units = new MeasurementSettings();
            SetUnits(units);
            var edgeInset = Linear.Create();
            // The edge inset is 5 cm only for a one-piece case-5 bearing with both infill flags
            // set.
            if (position.Bearing.GetComponentObject<HitBearingCase5>().Piece ==
                BearingPieceType.OnePiece && position.GeneralStatements.ArrangeInfillsBetweenBearings &&
                position.GeneralStatements.UseEdgeInfills) {
                edgeInset.set_Value(Linear.cm, 5);
            }

            // Compression uses the X offset and the width less the inset, while the drawn width at
            // the next step stays uninset.
            Compressors.CommonCompressor.CompressorX.CompressFeBearingNode(bearings, GetFeBearingXOffset(position),
                                                                           GetDiagramWidthX(position) - edgeInset);
            var diagramWidth = GetDiagramWidthX(position).get_Value(units.LinearUnit);

            var forces = new ForceGenerator {
                Units = units,
                LinearFormat = GetFormat(units.LinearDisplayUnit),
                ForceFormat = GetFormat(units.LineMomentUnit)
            };
            // Each force element's X is shifted by the X bearing offset in metres, with the offset
            // recomputed on each call of the lambda. Capacities below use the unshifted X.
            forces.Generate(position, bearings, m => m.X + (float) GetFeBearingXOffset(position).get_Value(Linear.m),
                            out var vForces, out var mForces);

            var capacities = new CapacityGenerator(new SumElementLegendPositionProvider(selection.PosElementList)) {
                Units = units
            };
            capacities.Generate(position, layingsections, m => m.X,
                              out var vCapacities, out var mCapacities,
                              out var vLegends, out var mLegends);

            var headerGenerator = new HeaderGenerator();
            headerGenerator.Generate(vForces, mForces, units, out var header1, out var header2);

            // to keep Fem-Graphics together
            var heightScale = GetHeightScale(vForces, mForces, vCapacities, mCapacities);
            var hasFKInLay = layingsections.Any(IsMixedFkLayingSection);
            var hasHTInLay = layingsections.Any(IsMixedHTLayingSection);
            var graphics = new List<IFemPrintGraphic>();
            graphics.Add(new FemPrintGraphic(viewport) {
                HeightScale = heightScale,
                DiagramWidth = diagramWidth,
                Forces = vForces,
                Capacities = vCapacities,
                Legend = vLegends,
                Header = header1
            });
            if (hasFKInLay) AddFKElementsHint(graphics.Last());
            if (hasHTInLay) AddHTElementsHint(graphics.Last());
            graphics.Add(new FemPrintGraphic(viewport) {
                HeightScale = heightScale,
                DiagramWidth = diagramWidth,
                Forces = mForces,
                Capacities = mCapacities,
                Legend = mLegends,
                Header = header2
            });
            if (hasFKInLay) AddFKElementsHint(graphics.Last());
            if (hasHTInLay) AddHTElementsHint(graphics.Last());
            return graphics;
        }

        /// <summary>
        /// Unlike the X path, no edge inset is applied here. The diagram width comes from the
        /// dedicated compressor rather than from GetDiagramWidthX.
        /// </summary>
        protected override IEnumerable<IFemPrintGraphic> GetYGraphics(HitPosition position, IHitSelection selection,
                                                                      SellaVia.ViewGraphic.vp_Viewport viewport) {
            if ((selection?.LayingSelectionList) == null)
                return Enumerable.Empty<IFemPrintGraphic>();

            var bearings = GetFeBearingsY(position).ToList();
            var units = new MeasurementSettings();
            SetUnits(units);

            // der y Kompressor ist anders
            var case5YCompressor = new Compressors.Case5YCompressor();
            // Compress must run before the bearings reach ForceGeneratorCase5Y, because it works
            // on the same materialized list.
            case5YCompressor.Compress(position, bearings);
            double diagramWidth = case5YCompressor.GetDiagramWidth(position).get_Value(units.LinearUnit);

            var forces = new ForceGeneratorCase5Y {
                Units = units,
                LinearFormat = GetFormat(units.LinearDisplayUnit),
                ForceFormat = GetFormat(units.LineMomentUnit)
            };
            forces.Generate(position, bearings, m => m.Y,
                            out var vForces,
                            out var mForces);

            // Both "y" and "-y" sections are accepted. The lazy filter is re-run for the capacity
            // generator and for each Any check.
            var layingsections = selection.LayingSelectionList
                                          .Where(ls => ls.Direction.ToLower() == "y"
                                                       || ls.Direction.ToLower() == "-y");
            var capacities = new CapacityGeneratorCase5Y(new SumElementLegendPositionProvider(selection.PosElementList)) {
                Units = units
            };
            // The selector reads the Y coordinate, matching the force generator above.
            capacities.Generate(position, layingsections, m => m.Y,
                                out var vCapacities, out var mCapacities,
                                out var vLegends, out var mLegends);

            var headerGenerator = new HeaderGenerator();
            headerGenerator.Generate(vForces, mForces, units, out var header1, out var header2);

            // to keep Fem-Graphics together
            var heightScale = GetHeightScale(vForces, mForces, vCapacities, mCapacities);
            // Both flags are taken from the "y" and "-y" sections.
            var hasFKInLay = layingsections.Any(IsMixedFkLayingSection);
            var hasHTInLay = layingsections.Any(IsMixedHTLayingSection);
            var graphics = new List<IFemPrintGraphic>();
            graphics.Add(new FemPrintGraphic(viewport) {
                HeightScale = heightScale,
                DiagramWidth = diagramWidth,
                Forces = vForces,
                Capacities = vCapacities,
                Legend = vLegends,
                Header = header1
            });
            // Each hint attaches to the graphic added just before it: first v, then m.
            if (hasFKInLay) AddFKElementsHint(graphics.Last());
            if (hasHTInLay) AddHTElementsHint(graphics.Last());
            graphics.Add(new FemPrintGraphic(viewport) {
                HeightScale = heightScale,
                DiagramWidth = diagramWidth,
                Forces = mForces,
                Capacities = mCapacities,
                Legend = mLegends,
                Header = header2
            });
            if (hasFKInLay) AddFKElementsHint(graphics.Last());
            if (hasHTInLay) AddHTElementsHint(graphics.Last());
            return graphics;
        }
    }
}
