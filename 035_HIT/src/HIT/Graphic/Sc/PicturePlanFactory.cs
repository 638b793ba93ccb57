/*
 * Builds the plan (top) view of an element. The first protective box and the first tapered-hole
 * plate are drawn once. Then every pressure anchor, pressure bar, stirrup bar, shear-reinforcement
 * bar and tension bar is added in that order. The box and plate, null when absent, are passed as
 * context to the parts that take them.
 */
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using HIT.Graphic.Sc.Factories;
using System.Linq;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc
{
	internal sealed class PicturePlanFactory : IPicturePlanFactory
	{
		#region Functions

		public vp_PartPicture GetPicture(IScGraphicElement element, vp_Viewport viewport)
		{
			vp_PartPicture picture = new(viewport);
			var pb = element.Items.OfType<IScProtectiveBox>().FirstOrDefault();
			if (pb is object)
			{
				picture.Add(ProtectiveBoxFactory.CreateProtectiveBoxTopView(viewport, pb));
			}
			var tp = element.Items.OfType<ISCTaperedHolePlate>().FirstOrDefault();
			if (tp is object)
			{
				picture.Add(TaperedHolePlateFactory.CreateTaperedHolePlateTopView(viewport, tp));
			}
			// Every anchor gets a picture, unlike the cut view, which draws only the last.
			foreach (var pA in element.Items.OfType<IScPressureAnchor>())
			{
				picture.Add(PressureAnchorFactory.CreatePressureAnchorTopView(viewport, pA, pb, tp));
			}
			foreach (var pressureBar in element.Items.OfType<IScPressureBar>())
			{
				picture.Add(PressureBarFactory.CreatePressureBarTopView(viewport, pressureBar, pb, tp));
			}
			foreach (var stirrupBar in element.Items.OfType<IScStirrupBar>())
			{
				picture.Add(StirrupFactory.CreateStirrupBarTopView(viewport, stirrupBar));
			}
			foreach (var shearReinforcementBar in element.Items.OfType<IScShearReinforcementBar>())
			{
				picture.Add(ShearReinforcementFactory.CreateShearReinforcementBarTopView(viewport, shearReinforcementBar, pb));
			}
			// Tension bars receive only the box, not the plate.
			foreach (var tensionBar in element.Items.OfType<IScTensionBar>())
			{
				picture.Add(TensionBarFactory.CreateTensionBarTopView(viewport, tensionBar, pb));
			}
			picture.Reset();
			return picture;
		}
		#endregion
	}
}
