/*
 * Builds the printed FEM diagrams for the Y direction of a case-4 slab, and supplies the Y diagram
 * width and the X bearing offset to the shared base factory. GetYGraphics keeps the laying
 * sections marked "y" and compresses the FE bearing nodes onto the diagram width, less an optional
 * 5 cm edge inset. It then generates force and capacity curves and returns them as a v graphic and
 * an m graphic that share one height scale. The X offset is chosen from the bearing piece type,
 * the infill settings, the slab geometry and a program-wide offset flag.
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
    internal sealed class Case4GraphicFactory : AbstractCaseGraphicFactory {
        public Case4GraphicFactory(IServiceProvider serviceContainer) : base(serviceContainer) { }

        /// <summary>
        /// The Y diagram spans the slab's L value, read in millimetres.
        /// </summary>
        protected override Linear GetDiagramWidthY(HitPosition position) =>
            Linear.Create(position.Geometry.GetComponentObject<Case4SlabGeometrie>().get_L(Linear.mm), Linear.mm);

        protected override IEnumerable<IFemPrintGraphic> GetYGraphics(HitPosition position, IHitSelection selection, SellaVia.ViewGraphic.vp_Viewport viewport) {
            // The null-conditional also covers a null selection, so both a missing selection and a
            // missing laying list produce no graphics.
            if ((selection?.LayingSelectionList) == null)
                return Enumerable.Empty<IFemPrintGraphic>();

            var bearings = GetFeBearingsY(position).ToList();
            // The Where filter is lazy, so it runs again each time layingsections is enumerated:
            // by the capacity generator and by both Any checks. The direction match ignores case.
            var layingsections = selection?.LayingSelectionList == null
                ? new List<ILayingSection>()
                : selection.LayingSelectionList.Where(ls => ls.Direction.ToLower() == "y");
            var units = new MeasurementSettings();
            SetUnits(units);
            // The inset stays zero unless the bearing is one-piece and both infill flags are set.
            // This is the same condition under which GetFeBearingXOffset returns 5 cm.
            var edgeInset = Linear.Create();
            if (position.Bearing.GetComponentObject<HitBearingCase4>().Piece == BearingPieceType.OnePiece
                && position.GeneralStatements.ArrangeInfillsBetweenBearings
                && position.GeneralStatements.UseEdgeInfills) {
                edgeInset.set_Value(Linear.cm, 5);
            }

            // The nodes are fitted into the width minus the inset, so an L of 1000 mm with the 5
            // cm inset gives 950 mm. The list made by ToList is the one later passed to the force
            // generator.
            Compressors.CommonCompressor.CompressorY.CompressFeBearingNode(bearings, GetFeBearingYOffset(position),
                                                                           GetDiagramWidthY(position) - edgeInset);
            // The drawn width is the full L, converted to the display unit, without the edge
            // inset.
            var diagramWidth = GetDiagramWidthY(position).get_Value(units.LinearUnit);

            var forces = new ForceGenerator {
                Units = units,
                LinearFormat = GetFormat(units.LinearDisplayUnit),
                ForceFormat = GetFormat(units.LineMomentUnit)
            };
            // The selector makes each force element's Y coordinate its position along the diagram.
            forces.Generate(position, bearings, m => m.Y,
                            out var vForces,
                            out var mForces);

            // Legend positions come from the selection's position elements.
            var capacities = new CapacityGenerator(new SumElementLegendPositionProvider(selection.PosElementList)) {
                Units = units
            };
            capacities.Generate(position, layingsections, m => m.Y,
                              out var vCapacities,
                              out var mCapacities,
                              out var vLegends,
                              out var mLegends);

            var headerGenerator = new HeaderGenerator();
            // Header 1 belongs to the vForces pair and header 2 to the mForces pair; the graphics
            // below keep that pairing.
            headerGenerator.Generate(vForces, mForces, units, out var header1, out var header2);

            // to keep Fem-Graphics together
            var heightScale = GetHeightScale(vForces, mForces, vCapacities, mCapacities);
            // These flags only decide which hint texts are attached to the two graphics below.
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
            // Last() is the v graphic just added, so the hints attach to it before the m graphic
            // is appended.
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
        /// The checks run in order. Multipiece defers to the base class. One-piece with both infill
        /// flags gives 5 cm. Otherwise the slab's ty is used when the geometry is present. Without
        /// geometry, the offset flag gives zero, and failing that the value is minus half the
        /// insulating width.
        /// </summary>
        protected override Linear GetFeBearingXOffset(HitPosition position) {
            var bearing = position.Bearing.GetComponentObject<HitBearingCase4>();
            if (bearing.Piece == BearingPieceType.Multipiece) return base.GetFeBearingXOffset(position);
            if (bearing.Piece == BearingPieceType.OnePiece
                && position.GeneralStatements.ArrangeInfillsBetweenBearings
                && position.GeneralStatements.UseEdgeInfills) {
                return Linear.Create(5, Linear.cm);
            }

            var slab = position.Geometry.GetComponentObject<Case4SlabGeometrie>();
            if (slab != null) return Linear.Create(slab.get_ty(Linear.mm), Linear.mm);
            if (ProgramProperties.FEM_with_Offset.UseOffset) return Linear.Create();

            // The insulating width is truncated to an int before halving, so 85.7 becomes 85 and
            // gives -42.5 mm.
            return Linear.Create(-((int) position.GeneralStatements.InsulatingWidth / 2d), Linear.mm);
        }

        /// <summary>
        /// The override only delegates, so Y offsets stay as the base class computes them.
        /// </summary>
        protected override Linear GetFeBearingYOffset(HitPosition position) => base.GetFeBearingYOffset(position);
    }
}
