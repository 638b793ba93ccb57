/*
 * Force generator that shifts each node offset, for point and line bearings alike, by an amount
 * taken from the slab geometry before the base method formats the force.
 */
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;

namespace HIT.Printing.Fem.Generators
{
	internal sealed class ForceGeneratorCase5Y : ForceGenerator
	{
		protected override IFemGraphicForce GenerateLineBearingMomentForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			// Only the position changes; the node's forces pass through unchanged.
			var newNodePosition = GetNewNodePosition(nodePosition, position);
			return base.GenerateLineBearingMomentForce(node, newNodePosition, position);
		}

		protected override IFemGraphicForce GenerateLineBearingShearForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			var newNodePosition = GetNewNodePosition(nodePosition, position);
			return base.GenerateLineBearingShearForce(node, newNodePosition, position);
		}

		protected override IFemGraphicForce GeneratePointBearingMomentForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			var newNodePosition = GetNewNodePosition(nodePosition, position);
			return base.GeneratePointBearingMomentForce(node, newNodePosition, position);
		}

		protected override IFemGraphicForce GeneratePointBearingShearForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			var newNodePosition = GetNewNodePosition(nodePosition, position);
			return base.GeneratePointBearingShearForce(node, newNodePosition, position);
		}

		private Linear GetNewNodePosition(Linear nodePosition, HitPosition position)
		{
			var geo = position.Geometry.GetComponentObject<Case5SlabGeometrie>();
			double offsetPosGreen;
			// With the program-wide offset setting on, only Lky is subtracted; otherwise the
			// insulating width and ty are subtracted as well.
			if (ProgramProperties.FEM_with_Offset.UseOffset)
			{
				offsetPosGreen = geo.get_Lky(Linear.mm);
			}
			else
			{
				// E.g. Lky 200 mm, an insulating width of 80 mm and ty 50 mm give 330 mm, so a
				// node at 1.5 m moves to 1170 mm.
				Linear insulating = Linear.Create(
					((int)position.GeneralStatements.InsulatingWidth), Linear.mm);

				offsetPosGreen =
					geo.get_Lky(Linear.mm) + insulating.get_Value(Linear.mm) + geo.get_ty(Linear.mm);
			}
			// The result is in millimetres, and the base method converts it to the configured
			// units for output.
			return Linear.Create(nodePosition.get_Value(Linear.mm) - offsetPosGreen, Linear.mm);
		}
	}
}
