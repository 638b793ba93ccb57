/*
 * Builds printable shear and moment reaction markers for each FE bearing node. Generate creates
 * one list per bearing in each output and adds that bearing's two lists to vForces and mForces at
 * the same index. For each node it then chooses the point-bearing or the line-bearing methods by
 * the bearing width. The four protected methods read the node's force ranges, convert them to
 * Units and format the text; subclasses override them to adjust values or positions.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;

namespace HIT.Printing.Fem.Generators
{
	internal class ForceGenerator : IForceGenerator
	{
		/// <summary>
		/// Format applied to the node offset text after it is rounded to three decimals.
		/// </summary>
		public string LinearFormat { get; set; } = "0.00";

		/// <summary>
		/// Format for force text; e.g. 12.3456 rounds to 12.346, and "0.00" then prints 12.35.
		/// </summary>
		public string ForceFormat { get; set; } = "0.00";

		public IMeasurementSettings Units { get; set; } = new MeasurementSettings();



		public void Generate(HitPosition position, IEnumerable<IFeBearing> bearings, Func<PointF, float> sideSelector, out List<IEnumerable<IFemGraphicForce>> vForces, out List<IEnumerable<IFemGraphicForce>> mForces)
		{
			vForces = new List<IEnumerable<IFemGraphicForce>>();
			mForces = new List<IEnumerable<IFemGraphicForce>>();
			foreach (var bearing in bearings)
			{
				// vertical reactions
				var vForcesOfBearing = new List<IFemGraphicForce>();
				// The list is added before its nodes are filled, so a bearing with no nodes still
				// yields an empty list and the indices stay aligned with the bearings.
				vForces.Add(vForcesOfBearing);

				// moment
				var mForcesOfBearing = new List<IFemGraphicForce>();
				mForces.Add(mForcesOfBearing);

				foreach (var node in bearing.Nodes)
				{
					// Here the selected coordinate is read as metres.
					var nodePosition = Linear.Create(sideSelector(node.Position), Linear.m);

					// A width of exactly zero counts as a point bearing with total forces; any
					// other width uses per-metre forces.
					if (bearing.Width == 0)
					{
						// point bearing
						vForcesOfBearing.Add(GeneratePointBearingShearForce(node, nodePosition, position));
						mForcesOfBearing.Add(GeneratePointBearingMomentForce(node, nodePosition, position));
					}
					else
					{
						// line bearing
						vForcesOfBearing.Add(GenerateLineBearingShearForce(node, nodePosition, position));
						mForcesOfBearing.Add(GenerateLineBearingMomentForce(node, nodePosition, position));
					}
				}
			}
		}

		protected virtual IFemGraphicForce GeneratePointBearingMomentForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			// Numeric Max, Min and Offset keep full precision; only the text is rounded. Offset is
			// in LinearUnit, while its text uses LinearDisplayUnit.
			return new FemGraphicForce()
			{
				Max = node.MomentForce.Max.get_Value(Units.PointMomentUnit),
				MaxText = Math.Round(node.MomentForce.Max.get_Value(Units.PointMomentUnit), 3).ToString(ForceFormat),
				Min = node.MomentForce.Min.get_Value(Units.PointMomentUnit),
				MinText = Math.Round(node.MomentForce.Min.get_Value(Units.PointMomentUnit), 3).ToString(ForceFormat),
				Offset = nodePosition.get_Value(Units.LinearUnit),
				OffsetText = Math.Round(nodePosition.get_Value(Units.LinearDisplayUnit), 3).ToString(LinearFormat),
			};
		}

		protected virtual IFemGraphicForce GeneratePointBearingShearForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			return new FemGraphicForce()
			{
				Max = node.ShearForce.Max.get_Value(Units.PointloadUnit),
				MaxText = Math.Round(node.ShearForce.Max.get_Value(Units.PointloadUnit), 3).ToString(ForceFormat),
				Min = node.ShearForce.Min.get_Value(Units.PointloadUnit),
				MinText = Math.Round(node.ShearForce.Min.get_Value(Units.PointloadUnit), 3).ToString(ForceFormat),
				Offset = nodePosition.get_Value(Units.LinearUnit),
				OffsetText = Math.Round(nodePosition.get_Value(Units.LinearDisplayUnit), 3).ToString(LinearFormat),
			};
		}

		/// <summary>
		/// Line bearings use the per-metre ranges in line units instead of the node's total forces.
		/// </summary>
		protected virtual IFemGraphicForce GenerateLineBearingMomentForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			return new FemGraphicForce()
			{
				Max = node.MomentForcePerMeter.Max.get_Value(Units.LineMomentUnit),
				MaxText = Math.Round(node.MomentForcePerMeter.Max.get_Value(Units.LineMomentUnit), 3).ToString(ForceFormat),
				Min = node.MomentForcePerMeter.Min.get_Value(Units.LineMomentUnit),
				MinText = Math.Round(node.MomentForcePerMeter.Min.get_Value(Units.LineMomentUnit), 3).ToString(ForceFormat),
				Offset = nodePosition.get_Value(Units.LinearUnit),
				OffsetText = Math.Round(nodePosition.get_Value(Units.LinearDisplayUnit), 3).ToString(LinearFormat),
			};
		}

		protected virtual IFemGraphicForce GenerateLineBearingShearForce(IFeBearingNode node, Linear nodePosition, HitPosition position)
		{
			return new FemGraphicForce()
			{
				Max = node.ShearForcePerMeter.Max.get_Value(Units.LineloadUnit),
				MaxText = Math.Round(node.ShearForcePerMeter.Max.get_Value(Units.LineloadUnit), 3).ToString(ForceFormat),
				Min = node.ShearForcePerMeter.Min.get_Value(Units.LineloadUnit),
				MinText = Math.Round(node.ShearForcePerMeter.Min.get_Value(Units.LineloadUnit), 3).ToString(ForceFormat),
				Offset = nodePosition.get_Value(Units.LinearUnit),
				OffsetText = Math.Round(nodePosition.get_Value(Units.LinearDisplayUnit), 3).ToString(LinearFormat),
			};
		}
	}
}
