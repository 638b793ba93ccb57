/*
 * Capacity generator that keeps all base behaviour, so element positions and values stay
 * unshifted.
 */
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;

namespace HIT.Printing.Fem.Generators
{
	internal sealed class CapacityGeneratorCase3Y : CapacityGenerator
	{
		public CapacityGeneratorCase3Y(IElementLegendPositionProvider elementLegendPositionProvider)
			: base(elementLegendPositionProvider)
		{
		}
	}
}
