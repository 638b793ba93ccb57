/*
 * Stacks the plan, cut and front pictures of one element into a single picture. Each present
 * sub-factory is asked for its view of the element. The results are added to a new container. The
 * cut view is moved below the plan view, and the front view below the cut view, with
 * SpaceBetweenPictures between each pair.
 */
using FentaVan.Extensions;
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System;

namespace HIT.Graphic.Sc
{
	public sealed class MergePictureFactory : IPictureFactory
	{
		public IPicturePlanFactory PlanFactory { get; } = new PicturePlanFactory();

		public IPictureCutFactory CutFactory { get; } = new PictureCutFactory();

		public IPictureFrontFactory FrontFactory { get; } = new PictureFrontFactory();

		/// <summary>
		/// 排列图纸时指示图纸之间的间距
		/// </summary>
		public double SpaceBetweenPictures { get; set; } = 50;

		public MergePictureFactory(IServiceProvider serviceProvider)
		{
			ServiceProvider =  serviceProvider.ThrowIfNull(nameof(serviceProvider));
		}

		public IServiceProvider ServiceProvider { get; }

		public vp_PartPicture GetPicture(IScGraphicElement element, vp_Viewport viewport)
		{
			vp_PartPicture planPicture = null;
			vp_PartPicture cutPicture = null;
			vp_PartPicture frontPicture = null;
			if (PlanFactory is not null)
			{
				planPicture = PlanFactory.GetPicture(element, viewport);
			}
			if (CutFactory is not null)
			{
				cutPicture = CutFactory.GetPicture(element, viewport);
			}
			if (FrontFactory is not null)
			{
				frontPicture = FrontFactory.GetPicture(element, viewport);
			}
			vp_PartPicture picture = new(viewport);
			if (planPicture is not null)
			{
				picture.Add(planPicture);
			}
			if (cutPicture is not null)
			{
				picture.Add(cutPicture);
				// Worked example: plan Bounds.Y = -20, cut height 100, spacing 50 gives y = -20 -
				// 150 = -170, and the cut picture is moved by that offset. Without a plan picture
				// the offset starts from 0.
				double y = 0;
				if (planPicture is not null)
				{
					y = planPicture.Bounds.Y;
				}
				y -= cutPicture.Bounds.Height + SpaceBetweenPictures;
				cutPicture.Move(0, y);
			}
			if (frontPicture is not null)
			{
				picture.Add(frontPicture);
				// The front view is placed from the cut picture's Bounds.Y after the cut picture
				// has been moved, so the stack continues downward. If there is no cut picture, the
				// offset starts from 0, not from the plan picture.
				double y = 0;
				if (cutPicture is not null)
				{
					y = cutPicture.Bounds.Y;
				}
				y -= frontPicture.Bounds.Height + SpaceBetweenPictures;
				frontPicture.Move(0, y);
			}
			return picture;
		}
	}
}
