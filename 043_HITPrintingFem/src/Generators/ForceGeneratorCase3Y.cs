/*
 * Force generator that, for one-piece Case 3 bearings, shows point-bearing moment and shear as
 * values per metre of the bearing side length. All other bearings go to the base methods with
 * their values unchanged.
 */
using System;
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;

namespace HIT.Printing.Fem.Generators
{
	internal sealed class ForceGeneratorCase3Y : ForceGenerator
	{
		protected override IFemGraphicForce GeneratePointBearingMomentForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			double bottomLength = 1;
			double minMoment = node.MomentForce.Min.ValueSI;
			double maxMoment = node.MomentForce.Max.ValueSI;
			HitBearingCase3 bearing = position.Bearing.GetComponentObject<HitBearingCase3>();
			if(bearing.Piece == BearingPieceType.OnePiece)
			{
				bottomLength = bearing.get_BearingSideLength(Linear.m);

				// This writes into the node's own values for the base call; they are restored
				// afterwards. E.g. 12 kNm over 3 m gives 4 kNm/m.
				node.MomentForce.Min.ValueSI /= bottomLength;
				node.MomentForce.Max.ValueSI /= bottomLength;

				// After the division, each value is passed through LineMoment.Convert from kNm/m
				// to the configured line moment unit and stored back before the base method reads
				// it.
				node.MomentForce.Min.ValueSI = LineMoment.Convert(node.MomentForce.Min.ValueSI, LineMoment.kNm_m, Units.LineMomentUnit);
				node.MomentForce.Max.ValueSI = LineMoment.Convert(node.MomentForce.Max.ValueSI, LineMoment.kNm_m, Units.LineMomentUnit);
			}

			IFemGraphicForce force = base.GeneratePointBearingMomentForce(node, nodePosition, position);
			node.MomentForce.Min.ValueSI = minMoment;
			node.MomentForce.Max.ValueSI = maxMoment;
			return force;
		}

		protected override IFemGraphicForce GeneratePointBearingShearForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			double bottomLength = 1;
			double minShear = node.ShearForce.Min.ValueSI;
			double maxShear = node.ShearForce.Max.ValueSI;
			HitBearingCase3 bearing = position.Bearing.GetComponentObject<HitBearingCase3>();
			// Only one-piece bearings change the shear; for any other bearing, bottomLength stays
			// unused and the base method sees the original values.
			if (bearing.Piece == BearingPieceType.OnePiece)
			{
				bottomLength = bearing.get_BearingSideLength(Linear.m);

				// E.g. 9 kN over a 1.5 m side gives 6 kN/m.
				node.ShearForce.Min.ValueSI /= bottomLength;
				node.ShearForce.Max.ValueSI /= bottomLength;

				node.ShearForce.Min.ValueSI = Lineload.Convert(node.ShearForce.Min.ValueSI, Lineload.kN_m, Units.LineloadUnit);
				node.ShearForce.Max.ValueSI = Lineload.Convert(node.ShearForce.Max.ValueSI, Lineload.kN_m, Units.LineloadUnit);
			}

			IFemGraphicForce force = base.GeneratePointBearingShearForce(node, nodePosition, position);
			// Restored before returning, so later users of the node see the original shear.
			node.ShearForce.Min.ValueSI = minShear;
			node.ShearForce.Max.ValueSI = maxShear;
			return force;
		}
	}
}
