/*
 * Builds the side (cut) view of an element by picking parts out of element.Items by type and
 * adding each part's side-view picture. The protective box and the tapered-hole plate are taken as
 * the first of their type. They are passed to the anchor, pressure-bar, tension-bar and
 * shear-reinforcement drawings, and are null when absent. For the anchor and each bar type, only
 * the last item is drawn.
 */
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using HIT.Graphic.Sc.Factories;
using System.Linq;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc
{
	internal sealed class PictureCutFactory : IPictureCutFactory
	{
		#region Functions

		public vp_PartPicture GetPicture(IScGraphicElement element, vp_Viewport viewport)
		{
			vp_PartPicture picture = new(viewport);
			// The box is drawn first, and its reference, possibly null, is reused by later parts.
			var pb = element.Items.OfType<IScProtectiveBox>().FirstOrDefault();
			if (pb is object)
			{
				picture.Add(ProtectiveBoxFactory.CreateProtectiveBoxSideView(viewport, pb));
			}
			var tp = element.Items.OfType<ISCTaperedHolePlate>().FirstOrDefault();
			if (tp is object)
			{
				picture.Add(TaperedHolePlateFactory.CreateTaperedHolePlateSideView(viewport, tp));
			}
			// Only the last pressure anchor is drawn, even when the element holds several.
			var pA = element.Items.OfType<IScPressureAnchor>().LastOrDefault();
			if (pA is object)
			{
				picture.Add(PressureAnchorFactory.CreatePressureAnchorSideView(viewport, pA, pb, tp));
			}
			var pressureBar = element.Items.OfType<IScPressureBar>().LastOrDefault();
			if (pressureBar is object)
			{
				picture.Add(PressureBarFactory.CreatePressureBarSideView(viewport, pressureBar, pb, tp));
			}
			var tensionBar = element.Items.OfType<IScTensionBar>().LastOrDefault();
			if (tensionBar is object)
			{
				picture.Add(TensionBarFactory.CreateTensionBarSideView(viewport, tensionBar, pb));
			}
			// The stirrup picture is made without the box or plate.
			var stirrupBar = element.Items.OfType<IScStirrupBar>().LastOrDefault();
			if (stirrupBar is object)
			{
				picture.Add(StirrupFactory.CreateStirrupBarSideView(viewport, stirrupBar));
			}
			var shearReinforcementBar = element.Items.OfType<IScShearReinforcementBar>().LastOrDefault();
			if (shearReinforcementBar is object)
			{
				picture.Add(ShearReinforcementFactory.CreateShearReinforcementBarSideView(viewport, shearReinforcementBar, pb));
			}
			picture.Reset();
			return picture;
		}
		#endregion
	}
}
