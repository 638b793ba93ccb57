/*
 * Capacity generator that keeps the base capacity values but shifts each element's start and end
 * left by the slab's Lky plus the insulating width.
 */
using SellaVia.Measurement;
using SellaVia.ViewGraphic;
using HIT.Contract;
using HIT.Project;

namespace HIT.Printing.Fem.Generators
{
	internal sealed class CapacityGeneratorCase5Y : CapacityGenerator
	{
		public CapacityGeneratorCase5Y(IElementLegendPositionProvider elementLegendPositionProvider)
			: base(elementLegendPositionProvider)
		{
		}

		protected override void GetElementValues(
			HitPosition position,
			ISelectableHitElement selectableElement,
			Linear layingSectionStart,
			out Linear start,
			out Linear end,
			out Lineload minV,
			out Lineload maxV,
			out LineMoment minM,
			out LineMoment maxM)
		{
			base.GetElementValues(
				position,
				selectableElement,
				layingSectionStart,
				out start,
				out end,
				out minV,
				out maxV,
				out minM,
				out maxM);

			var geo = position.Geometry.GetComponentObject<Case5SlabGeometrie>();

			// InsulatingWidth is cast to int, so a fractional width is truncated before use. E.g.
			// Lky 200 mm plus an insulating width of 80 mm gives 280 mm, which moves a start of
			// 1250 mm to 970 mm.
			Linear insulating = Linear.Create(
				((int)position.GeneralStatements.InsulatingWidth), Linear.mm);

			var offsetPosGreen = geo.get_Lky(Linear.mm) + insulating.get_Value(Linear.mm);

			start.set_Value(Linear.mm, start.get_Value(Linear.mm) - offsetPosGreen);
			end.set_Value(Linear.mm, end.get_Value(Linear.mm) - offsetPosGreen);
		}
	}
}
