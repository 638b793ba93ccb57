/*
 * Builds the front view of an element from its parts. The first protective box and the first
 * tapered-hole plate are drawn once. Unlike the cut view, every pressure anchor, pressure bar and
 * tension bar is drawn, one picture each. Stirrup and shear-reinforcement bars get no front
 * picture here.
 */
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using HIT.Graphic.Sc.Factories;
using System.Linq;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc
{
	internal sealed class PictureFrontFactory : IPictureFrontFactory
	{
		#region Functions

		public vp_PartPicture GetPicture(IScGraphicElement element, vp_Viewport viewport)
		{
			vp_PartPicture picture = new(viewport);
			var pb = element.Items.OfType<IScProtectiveBox>().FirstOrDefault();
			if (pb is object)
			{
				picture.Add(ProtectiveBoxFactory.CreateProtectiveBoxFrontView(viewport, pb));
			}
			var tp = element.Items.OfType<ISCTaperedHolePlate>().FirstOrDefault();
			if (tp is object)
			{
				// The plate is drawn with the first and last pressure anchors when any exist.
				// Otherwise it uses the first and last pressure bars, and otherwise it is drawn
				// alone. Anchors win when both kinds are present, and with a single anchor p1 and
				// p3 are the same item.
				if (element.Items.OfType<IScPressureAnchor>().Any())
				{
					var p1 = element.Items.OfType<IScPressureAnchor>().FirstOrDefault();
					var p3 = element.Items.OfType<IScPressureAnchor>().LastOrDefault();
					picture.Add(TaperedHolePlateFactory.CreateTaperedHolePlateFrontView(viewport, tp, p1, p3));
				}
				else if (element.Items.OfType<IScPressureBar>().Any())
				{
					var p1 = element.Items.OfType<IScPressureBar>().FirstOrDefault();
					var p2 = element.Items.OfType<IScPressureBar>().LastOrDefault();
					picture.Add(TaperedHolePlateFactory.CreateTaperedHolePlateFrontView(viewport, tp, p1, p2));
				}
				else
				{
					picture.Add(TaperedHolePlateFactory.CreateTaperedHolePlateFrontView(viewport, tp));
				}
			}
			// Items are enumerated again per type, and each one is added in list order.
			foreach (var pA in element.Items.OfType<IScPressureAnchor>())
			{
				picture.Add(PressureAnchorFactory.CreatePressureAnchorFrontView(viewport, pA));
			}
			foreach (var pressureBar in element.Items.OfType<IScPressureBar>())
			{
				picture.Add(PressureBarFactory.CreatePressureBarFrontView(viewport, pressureBar));
			}
			foreach (var tensionBar in element.Items.OfType<IScTensionBar>())
			{
				picture.Add(TensionBarFactory.CreateTensionBarFrontView(viewport, tensionBar));
			}
			picture.Reset();
			return picture;
		}
		#endregion
	}
}
