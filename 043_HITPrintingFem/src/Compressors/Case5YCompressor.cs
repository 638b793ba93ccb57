/*
 * Fits the Y coordinates of the finite-element bearing nodes of a case-5 slab into the diagram
 * band. Slab dimensions are read in millimetres. The nodes are then shifted so the band starts at
 * zero, the shared Y compressor squeezes nodes that overhang either end of the band, and the nodes
 * are shifted back. The global UseOffset setting picks both the shift distances and the band
 * width, so Compress and GetDiagramWidth read the same flag.
 */
using System.Collections.Generic;
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;

namespace HIT.Printing.Fem.Compressors
{
    internal sealed class Case5YCompressor
    {
        public void Compress(HitPosition position, List<IFeBearing> bearings)
        {
            if (ProgramProperties.FEM_with_Offset.UseOffset)
            {
                CompressUseOffset(position, bearings);
            }
            else
            {
                CompressNotUseOffset(position, bearings);
            }
        }

        public void CompressNotUseOffset(HitPosition position, List<IFeBearing> bearings)
        {
            SellaVia.Measurement.Linear width;
            SellaVia.Measurement.Linear lky;
            SellaVia.Measurement.Linear ty;
            SellaVia.Measurement.Linear insulatingWidth;
            GetCaseSpecificValuesY(position, out width, out lky, out ty, out insulatingWidth);

            SellaVia.Measurement.Linear diagramOffset = SellaVia.Measurement.Linear.Create();

            var isEdgeBearingPiece = position.Bearing.GetComponentObject<HitBearingCase5>().Piece == BearingPieceType.Multipiece;
            // Only a multipiece bearing that has infills arranged between bearings and edge
            // infills enabled gets a 5 cm diagram offset. In every other case the offset stays
            // zero.
            if (isEdgeBearingPiece && position.GeneralStatements.ArrangeInfillsBetweenBearings && position.GeneralStatements.UseEdgeInfills)
            {
                diagramOffset.set_Value(SellaVia.Measurement.Linear.cm, 5d);
            }

            // The compressor below is called with a zero bearing offset, so the band start (lky +
            // ty + insulatingWidth - diagramOffset) is first moved to Y = 0. Example: lky 100 mm,
            // ty 50 mm, insulation 80 mm and offset 50 mm give a shift of -0.18 m.
            MoveFeBearingNodes(bearings, (float)(-(lky + ty + insulatingWidth - diagramOffset).get_Value(SellaVia.Measurement.Linear.m)));
            CommonCompressor.CompressorY.CompressFeBearingNode(bearings, SellaVia.Measurement.Linear.Create(), GetDiagramWidth(position));
            // The return shift leaves out diagramOffset, so with the 5 cm offset the nodes end
            // 0.05 m higher than they started (-0.18 m, then +0.23 m).
            MoveFeBearingNodes(bearings, (float)(ty + lky + insulatingWidth).get_Value(SellaVia.Measurement.Linear.m));
        }

        public void CompressUseOffset(HitPosition position, List<IFeBearing> bearings)
        {
            SellaVia.Measurement.Linear width;
            SellaVia.Measurement.Linear lky;
            SellaVia.Measurement.Linear ty;
            SellaVia.Measurement.Linear insulatingWidth;
            GetCaseSpecificValuesY(position, out width, out lky, out ty, out insulatingWidth);

            SellaVia.Measurement.Linear diagramOffset = SellaVia.Measurement.Linear.Create();

            var isEdgeBearingPiece = position.Bearing.GetComponentObject<HitBearingCase5>().Piece == BearingPieceType.Multipiece;
            if (isEdgeBearingPiece && position.GeneralStatements.ArrangeInfillsBetweenBearings && position.GeneralStatements.UseEdgeInfills)
            {
                diagramOffset.set_Value(SellaVia.Measurement.Linear.cm, 5d);
            }

            // With UseOffset only lky sets the band start; ty and the insulation are not shifted
            // out. This matches the wider band that GetDiagramWidth returns in this mode.
            MoveFeBearingNodes(bearings, (float)(-(lky - diagramOffset).get_Value(SellaVia.Measurement.Linear.m)));
            CommonCompressor.CompressorY.CompressFeBearingNode(bearings, SellaVia.Measurement.Linear.Create(), GetDiagramWidth(position));
            MoveFeBearingNodes(bearings, (float)lky.get_Value(SellaVia.Measurement.Linear.m));
        }

        /// <summary>
        /// Example: L 1000 mm, lky 100 mm and insulation 80 mm give 0.9 m with UseOffset and 0.82 m
        /// without it.
        /// </summary>
        public SellaVia.Measurement.Linear GetDiagramWidth(HitPosition position)
        {
            SellaVia.Measurement.Linear width;
            SellaVia.Measurement.Linear lky;
            SellaVia.Measurement.Linear ty;
            SellaVia.Measurement.Linear insulatingWidth;
            GetCaseSpecificValuesY(position, out width, out lky, out ty, out insulatingWidth);

            return ProgramProperties.FEM_with_Offset.UseOffset
                ? width - lky
                : (width - lky - insulatingWidth);
        }

        /// <summary>
        /// width is the slab's L. The insulating width is cast to int, so any fraction of a
        /// millimetre is dropped.
        /// </summary>
        private void GetCaseSpecificValuesY(HitPosition position, out SellaVia.Measurement.Linear width, out SellaVia.Measurement.Linear lky, out SellaVia.Measurement.Linear ty, out SellaVia.Measurement.Linear insulatingWidth)
        {
            var slab = position.Geometry.GetComponentObject<Case5SlabGeometrie>();
            width = SellaVia.Measurement.Linear.Create(slab.get_L(SellaVia.Measurement.Linear.mm), SellaVia.Measurement.Linear.mm);
            lky = SellaVia.Measurement.Linear.Create(slab.get_Lky(SellaVia.Measurement.Linear.mm), SellaVia.Measurement.Linear.mm);
            ty = SellaVia.Measurement.Linear.Create(slab.get_ty(SellaVia.Measurement.Linear.mm), SellaVia.Measurement.Linear.mm);
            insulatingWidth = SellaVia.Measurement.Linear.Create((int)position.GeneralStatements.InsulatingWidth, SellaVia.Measurement.Linear.mm);
        }

        private void MoveFeBearingNodes(IEnumerable<IFeBearing> bearings, float offset)
        {
            foreach (var bearing in bearings)
            {
                foreach (var node in bearing.Nodes)
                {
                    // PointF is a struct, so the node gets a new point with only Y changed rather
                    // than being edited in place.
                    node.Position = new System.Drawing.PointF(node.Position.X, node.Position.Y + offset);
                }
            }
        }
    }
}
