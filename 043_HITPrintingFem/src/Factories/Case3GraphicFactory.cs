/*
 * Builds the printed FEM diagrams for Case3 positions. Bearings come from the global
 * FemBearingList instance, without stiff elements and edge supports, and are compressed along the
 * relevant axis. They then go through force, capacity and header generators, and every result
 * becomes a FemPrintGraphic. The x-direction yields one pair of graphics, holding the X and Y
 * force components. The y-direction yields one such pair for each x position where bearings and
 * laying sections coincide. GetFeBearingXOffset picks the bearing shift by piece type, and
 * TryExtendPointLoadY rewrites point-bearing nodes in place before y forces are generated.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SellaVia.Measurement;
using SellaVia.FEM;
using SellaVia.ViewGraphic;
using HIT.Contract;
using HIT.Project;
using HIT.Printing.Fem.Model;
using HIT.Printing.Fem.Compressors;
using HIT.Printing.Fem.Extensions;
using HIT.Printing.Fem.Factories.Providers;
using HIT.Printing.Fem.Generators;
using HIT.Printing.Fem.ViewGraphic;
using System.Drawing;
using HIT.Printing.Fem.Contract;

namespace HIT.Printing.Fem.Factories
{
    /// <summary>
    /// Graphicfactory for Case3
    /// </summary>
    internal sealed class Case3GraphicFactory : AbstractCaseGraphicFactory
    {
        /// <summary>
        /// Creates a new Case3GraphicFactor
        /// </summary>
        public Case3GraphicFactory(IServiceProvider serviceContainer)
            : base(serviceContainer)
        { }

        /// <summary>
        /// Gets the bearings along the y-axis
        /// </summary>
        protected override IEnumerable<IFeBearing> GetFeBearingsY(HitPosition position)=>
            FemExtensions.Convert(FemBearingList.GetInstance().Bearing.Where(b => b.TYP != FemBearing.eTypeLager.StiffElement && b.TYP != FemBearing.eTypeLager.EdgeSupports));

        /// <summary>
        /// Gets the diagram width along the y-axis
        /// </summary>
        protected override Linear GetDiagramWidthY(HitPosition position) =>
            Linear.Create(position.Geometry.GetComponentObject<Case3SlabGeometrie>().get_L(Linear.mm), Linear.mm);

        /// <summary>
        /// Gets the graphics printed in the in x-direction
        /// </summary>
        protected override IEnumerable<IFemPrintGraphic> GetXGraphics(HitPosition position, IHitSelection selection, vp_Viewport viewport)
        {
            // A null selection or a null laying list yields an empty result instead of an
            // exception.
            if (selection?.LayingSelectionList == null)
            {
                return Enumerable.Empty<IFemPrintGraphic>();
            }
            // The list is built once, so the compressor and the force generator receive the same
            // bearing instances.
            var bearings = GetFeBearingsX(position).ToList();
            // Direction is matched case-insensitively. The query is deferred, so the generator and
            // the two Any calls each enumerate it again.
            var layingSelectionListX = selection.LayingSelectionList.Where(ls => ls.Direction.ToLower() == "x");
            var measurementSettings = new MeasurementSettings();
            SetUnits(measurementSettings);
            // sideOffset stays zero unless the same one-piece condition holds that makes
            // GetFeBearingXOffset return 5 cm.
            var sideOffset = Linear.Create();
            if (position.Bearing.GetComponentObject<HitBearingCase3>().Piece == BearingPieceType.OnePiece && position.GeneralStatements.ArrangeInfillsBetweenBearings && position.GeneralStatements.UseEdgeInfills)
            {
                sideOffset.set_Value(Linear.cm, 5);
            }
            // Only the compressor sees the reduced width. For example, a 1.20 m diagram with edge
            // infills is compressed to 1.15 m, while the drawing below still uses 1.20 m.
            CommonCompressor.CompressorX.CompressFeBearingNode(bearings, GetFeBearingXOffset(position), GetDiagramWidthX(position) - sideOffset);
            var width = GetDiagramWidthX(position).get_Value(measurementSettings.LinearUnit);
            List<IEnumerable<IFemGraphicForce>> graphicForcesX;
            List<IEnumerable<IFemGraphicForce>> graphicForcesY;
            // Each node X is shifted by the bearing x offset in metres, so a node at 0.30 m with a
            // 5 cm offset is drawn at 0.35 m.
            new ForceGenerator { Units = measurementSettings, LinearFormat = GetFormat(measurementSettings.LinearDisplayUnit), ForceFormat = GetFormat(measurementSettings.LineMomentUnit) }
                .Generate(position, bearings, p => p.X + (float)GetFeBearingXOffset(position).get_Value(Linear.m), out graphicForcesX, out graphicForcesY);
            List<IElementCapacity> graphicCapacityX;
            List<IElementCapacity> graphicCapacityY;
            List<IElementLegend> graphicLegendX;
            List<IElementLegend> graphicLegendY;
            // Capacities use the unshifted X, unlike the forces above.
            new CapacityGenerator(new SumElementLegendPositionProvider(selection.PosElementList))
            { Units = measurementSettings }.Generate(position, layingSelectionListX, p => p.X, out graphicCapacityX, out graphicCapacityY, out graphicLegendX, out graphicLegendY);
            var graphics = new List<IFemPrintGraphic>();
            string headerX;
            string headerY;
            new HeaderGenerator().Generate(graphicForcesX, graphicForcesY, measurementSettings, out headerX, out headerY);
            // One scale serves both graphics, so their heights stay comparable.
            var heightScale = GetHeightScale(graphicForcesX, graphicForcesY, graphicCapacityX, graphicCapacityY);
            var hasFkX = layingSelectionListX.Any(IsMixedFkLayingSection);
            var hasHtX = layingSelectionListX.Any(IsMixedHTLayingSection);

            // The first graphic carries the X force components. The hints attach to it through
            // Last, so they must be added right after it.
            graphics.Add(new FemPrintGraphic(viewport)
            {
                HeightScale = heightScale,
                DiagramWidth = width,
                Forces = graphicForcesX,
                Capacities = graphicCapacityX,
                Legend = graphicLegendX,
                Header = headerX
            });
            if (hasFkX)
            {
                AddFKElementsHint(graphics.Last());
            }
            if (hasHtX)
            {
                AddHTElementsHint(graphics.Last());
            }

            // The second graphic carries the Y components and gets the same FK and HT hints,
            // decided from the x sections.
            graphics.Add(new FemPrintGraphic(viewport)
            {
                HeightScale = heightScale,
                DiagramWidth = width,
                Forces = graphicForcesY,
                Capacities = graphicCapacityY,
                Legend = graphicLegendY,
                Header = headerY
            });
            if (hasFkX)
            {
                AddFKElementsHint(graphics.Last());
            }
            if (hasHtX)
            {
                AddHTElementsHint(graphics.Last());
            }
            return graphics;
        }

        /// <summary>
        /// Gets the graphics printed in the in y-direction
        /// </summary>
        protected override IEnumerable<IFemPrintGraphic> GetYGraphics(HitPosition position, IHitSelection selection, vp_Viewport viewport)
        {
            if (selection?.LayingSelectionList == null)
            {
                return Enumerable.Empty<IFemPrintGraphic>();
            }
            // Same filter as GetFeBearingsY, but kept as a list. The lookup and
            // TryExtendPointLoadY then work on the same objects, so node replacements reach the
            // force generator.
            var bearings = FemBearingList.GetInstance().Bearing.Where(b => b.TYP != FemBearing.eTypeLager.StiffElement && b.TYP != FemBearing.eTypeLager.EdgeSupports).Convert().ToList();
            var measurementSettings = new MeasurementSettings();
            SetUnits(measurementSettings);
            // Unlike the x case, the full y width goes to the compressor with no side offset.
            CommonCompressor.CompressorY.CompressFeBearingNode(bearings, GetFeBearingYOffset(position), GetDiagramWidthY(position));
            var diagramYWidth = GetDiagramWidthY(position).get_Value(measurementSettings.LinearUnit);
            // Both "y" and "-y" sections count, in any letter case.
            var layingSelectionList = selection.LayingSelectionList
                .Where(ls => ls.Direction.ToLower() == "y" || ls.Direction.ToLower() == "-y");

            // The cast happens before the division, so this is integer division. An
            // InsulatingWidth of 80 gives 40, and 75 gives 37.
            var feBearingXOffset = 0;
            if (position.Bearing.GetComponentObject<HitBearingCase3>().Piece == BearingPieceType.Multipiece)
            {
                feBearingXOffset = (int)position.GeneralStatements.InsulatingWidth / 2;
            }

            // Bearings are grouped by their first node's X, scaled by 1000, shifted and rounded.
            // For example, a node at 0.5 m with an offset of 40 gets the key 540, which is
            // compared with laying-section start X values.
            var groupedBearings = bearings.ToLookup(fe => Math.Round(fe.Nodes.First().Position.X * 1000 + feBearingXOffset, 0));
            // Section keys are not rounded, so only exact matches pair with a bearing group.
            var groupedLayingSections = layingSelectionList.ToLookup(ls => ls.StartPoint.X);
            var graphics = new List<IFemPrintGraphic>();
            var elementLegendPositionProvider = new SumElementLegendPositionProvider(selection.PosElementList);
            var forceGeneratorCase3Y = new ForceGeneratorCase3Y { Units = measurementSettings, LinearFormat = GetFormat(measurementSettings.LinearDisplayUnit), ForceFormat = GetFormat(measurementSettings.LineMomentUnit) };
            var capacityGenerator = new CapacityGeneratorCase3Y(elementLegendPositionProvider)
            { Units = measurementSettings };
            // This is an inner join, so x positions lacking either bearings or sections produce no
            // graphics. One pair of graphics is added for each key common to both lookups, in
            // bearing-group order.
            foreach (var subItem in groupedBearings.Join(groupedLayingSections, fe => fe.Key, ls => ls.Key, (fe, ls) => new { Bearings = fe, Sections = ls }))
            {
                // This must run before Generate, because it may replace the point bearing's nodes.
                // Its return value is not used.
                TryExtendPointLoadY(subItem.Bearings, subItem.Sections, position, measurementSettings);
                List<IEnumerable<IFemGraphicForce>> graphicForcesX;
                List<IEnumerable<IFemGraphicForce>> graphicForcesY;
                // The generators are created once and reused for every group.
                forceGeneratorCase3Y.Generate(position, subItem.Bearings, p => p.Y, out graphicForcesX, out graphicForcesY);
                List<IElementCapacity> graphicCapacityX;
                List<IElementCapacity> graphicCapacityY;
                List<IElementLegend> graphicLegendX;
                List<IElementLegend> graphicLegendY;
                capacityGenerator.Generate(position, subItem.Sections, p => p.Y, out graphicCapacityX, out graphicCapacityY, out graphicLegendX, out graphicLegendY);

                // The height scale is computed per group, so the pairs for different x positions
                // may differ in scale.
                var heightScale = GetHeightScale(graphicForcesX, graphicForcesY, graphicCapacityX, graphicCapacityY);
                string headerX;
                string headerY;
                new HeaderGenerator().Generate(graphicForcesX, graphicForcesY, measurementSettings, out headerX, out headerY);
                // The FK hint depends only on this group's sections. The HT hint checks every y
                // section, so it appears on all groups once any y section qualifies.
                var hasFkX = subItem.Sections.Any(IsMixedFkLayingSection);
                var hasHtX = layingSelectionList.Any(IsMixedHTLayingSection);
                graphics.Add(new FemPrintGraphic(viewport)
                {
                    HeightScale = heightScale,
                    DiagramWidth = diagramYWidth,
                    Forces = graphicForcesX,
                    Capacities = graphicCapacityX,
                    Legend = graphicLegendX,
                    Header = headerX
                });
                if (hasFkX)
                {
                    AddFKElementsHint(graphics.Last());
                }
                if (hasHtX)
                {
                    AddHTElementsHint(graphics.Last());
                }

                // The Y-component graphic of the pair takes the same hints as its X partner.
                graphics.Add(new FemPrintGraphic(viewport)
                {
                    HeightScale = heightScale,
                    DiagramWidth = diagramYWidth,
                    Forces = graphicForcesY,
                    Capacities = graphicCapacityY,
                    Legend = graphicLegendY,
                    Header = headerY
                });
                if (hasFkX)
                {
                    AddFKElementsHint(graphics.Last());
                }
                if (hasHtX)
                {
                    AddHTElementsHint(graphics.Last());
                }
            }

            // This is empty when no bearing group matches a section start.
            return graphics;
        }

        /// <summary>
        /// Gets the x offset of the bearings
        /// </summary>
        protected override Linear GetFeBearingXOffset(HitPosition position)
        {
            // Every branch below depends on the Case3 piece type.
            var piece = position.Bearing.GetComponentObject<HitBearingCase3>();
            if (piece.Piece == BearingPieceType.Multipiece)
            {
                // Multipiece bearings keep the base offset.
                return base.GetFeBearingXOffset(position);
            }
            else if (piece.Piece == BearingPieceType.OnePiece && position.GeneralStatements.ArrangeInfillsBetweenBearings && position.GeneralStatements.UseEdgeInfills)
            {
                // This 5 cm matches the sideOffset subtracted from the compressed width in
                // GetXGraphics.
                return Linear.Create(5, Linear.cm);
            }

            //If slab geometry is not null for all generated position
            var geo = position.Geometry.GetComponentObject<Case3SlabGeometrie>();

            // Otherwise the slab geometry's ty, in mm, wins whenever geometry exists.
            if (geo != null)
                return Linear.Create(geo.get_ty(Linear.mm), Linear.mm);


            // Without geometry, the global FEM offset setting decides whether the offset is zero.
            if (ProgramProperties.FEM_with_Offset.UseOffset)
                return Linear.Create();
            else
            {
                // The indexer value and NotchEnd are both read in mm.
                var notchStart = piece[Linear.mm];
                var notchEnd = piece.get_NotchEnd(Linear.mm);

                // With no notch on either side, bearings shift back by half the insulating width.
                // Here the division is floating-point, so 75 gives -37.5 mm.
                if (notchStart == 0 && notchEnd == 0)
                    return Linear.Create(-((int)position.GeneralStatements.InsulatingWidth / 2d), Linear.mm);
                else
                    return Linear.Create(0, Linear.mm);
              
            }
        }

        /// <summary>
        /// Only acts for PIECE0 groups that contain a point bearing; otherwise the bearings stay
        /// untouched and false is returned. On success the point bearing's nodes are replaced in
        /// place, so later force generation for this group sees the widened load.
        /// </summary>
        private bool TryExtendPointLoadY(IEnumerable<IFeBearing> bearings, IEnumerable<ILayingSection> sections, HitPosition position, MeasurementSettings units)
        {
            // Only one-piece bearings are extended; other piece types return false.
            var piece = position.Bearing.GetComponentObject<HitBearingCase3>();
            if (piece.Piece == BearingPieceType.OnePiece)
            {
                if (bearings.Any(b => b.IsCase3PointBearing))
                {
                    // The side length in metres divides the point values, turning kN and kNm into
                    // per-metre values.
                    var l = piece.get_BearingSideLength(Linear.m);
                    // Only the first point bearing in the group is changed. The cast to FeBearing
                    // allows its Nodes to be replaced.
                    var feBearing = (FeBearing)bearings.First(b => b.IsCase3PointBearing);
                    var node = (FeBearingNode)feBearing.Nodes.First();
                    // The join guarantees at least one section per group, so First cannot fail
                    // here.
                    var section = sections.First();
                    // The start node sits at the section start, converted from mm to m. It keeps
                    // the point values and adds per-metre ones, for example 12 kN over a 0.4 m
                    // side gives 30 kN/m.
                    var item1 = new FeBearingNode
                    {
                        MomentForce = node.MomentForce,
                        Position = new PointF { X = section.StartPoint.X / 1000f, Y = section.StartPoint.Y / 1000f },
                        ShearForce = node.ShearForce,
                        MomentForcePerMeter = new MinMax<LineMoment>
                        {
                            Min = LineMoment.Create(node.MomentForce.Min.get_Value(PointMoment.kNm) / l, LineMoment.kNm_m),
                            Max = LineMoment.Create(node.MomentForce.Max.get_Value(PointMoment.kNm) / l, LineMoment.kNm_m)
                        },
                        ShearForcePerMeter = new MinMax<Lineload>
                        {
                            Min = Lineload.Create(node.ShearForce.Min.get_Value(Pointload.kN) / l, Lineload.kN_m),
                            Max = Lineload.Create(node.ShearForce.Max.get_Value(Pointload.kN) / l, Lineload.kN_m)
                        }
                    };
                    // The end node sits at the section end with identical loads, so the load now
                    // spans the whole section.
                    var item2 = new FeBearingNode
                    {
                        MomentForce = node.MomentForce,
                        Position = new PointF { X = section.EndPoint.X / 1000f, Y = section.EndPoint.Y / 1000f },
                        ShearForce = node.ShearForce,
                        MomentForcePerMeter = new MinMax<LineMoment>
                        {
                            Min = LineMoment.Create(node.MomentForce.Min.get_Value(PointMoment.kNm) / l, LineMoment.kNm_m),
                            Max = LineMoment.Create(node.MomentForce.Max.get_Value(PointMoment.kNm) / l, LineMoment.kNm_m)
                        },
                        ShearForcePerMeter = new MinMax<Lineload>
                        {
                            Min = Lineload.Create(node.ShearForce.Min.get_Value(Pointload.kN) / l, Lineload.kN_m),
                            Max = Lineload.Create(node.ShearForce.Max.get_Value(Pointload.kN) / l, Lineload.kN_m)
                        }
                    };
                    // The two new nodes replace the original node list of that bearing.
                    feBearing.Nodes = new IFeBearingNode[] { item1, item2 };
                    return true;
                }
            }
            return false;
        }
    }
}
