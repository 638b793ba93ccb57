/*
 * Builds three flat pictures of a disc, one per view plane. The top and side views are single
 * rectangles sized by outer diameter and thickness. The front view is a 32-sided polygon that
 * approximates the disc's circle. Each method adds one filled polygon in local coordinates to a
 * new picture on the given viewport. It then shifts the picture by the two start-position
 * coordinates of that plane: X,Y for top, Y,Z for side and X,Z for front.
 */
using SellaVia.Math;
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System.Drawing;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
	internal static class DiscFactory
	{
		public static vp_PartPicture CreateDiscTopView(vp_Viewport viewport, IScDisc disc)
		{
			vp_PartPicture picture = new(viewport);
			var rectangle = new vp_Polygon();
			picture.Add(rectangle);
			rectangle.CreatePoints(4);
			// The rectangle is centred on x = 0 and spans 0 to Thickness in y. For example,
			// diameter 100 and thickness 10 give the corners (-50,0), (50,0), (50,10) and
			// (-50,10).
			var halfDiameter = disc.OuterDiameter / 2;
			rectangle.SetPoint(0, -halfDiameter, 0);
			rectangle.SetPoint(1, halfDiameter, 0);
			rectangle.SetPoint(2, halfDiameter, disc.Thickness);
			rectangle.SetPoint(3, -halfDiameter, disc.Thickness);
			rectangle.FillColor = Color.LightSlateGray;
			picture.Move(disc.StartPosition.X, disc.StartPosition.Y);
			return picture;
		}

		public static vp_PartPicture CreateDiscSideView(vp_Viewport viewport, IScDisc disc)
		{
			vp_PartPicture picture = new(viewport);
			var rectangle = new vp_Polygon();
			picture.Add(rectangle);
			rectangle.CreatePoints(4);
			// Here the axes are swapped: thickness runs along x from 0, and the diameter is
			// centred on y.
			rectangle.SetPoint(0, 0, -disc.OuterDiameter / 2);
			rectangle.SetPoint(1, disc.Thickness, -disc.OuterDiameter / 2);
			rectangle.SetPoint(2, disc.Thickness, disc.OuterDiameter / 2);
			rectangle.SetPoint(3, 0, disc.OuterDiameter / 2);
			rectangle.FillColor = Color.LightSlateGray;
			picture.Move(disc.StartPosition.Y, disc.StartPosition.Z);
			return picture;
		}

		public static vp_PartPicture CreateDiscFrontView(vp_Viewport viewport, IScDisc disc)
		{
			vp_PartPicture picture = new(viewport);
			int cc = 32;
			// With 32 vertices each step is 11.25 degrees, so vertex i lies at radius halfDiameter
			// and angle 11.25·i.
			double angle = 360.0 / cc;
			var halfDiameter = disc.OuterDiameter / 2;
			vp_Polygon cPath = new();
			picture.Add(cPath);
			cPath.CreatePoints(cc);
			cPath.FillColor = Color.LightSlateGray;
			for (int index = 0; index < cc; index++)
			{
				// Each vertex starts from a new vector on the +X axis, so every rotation is
				// measured from zero rather than from the previous vertex.
				Vector2D v1 = new Vector2D(halfDiameter, 0);
				v1.Rotate(angle * index);
				cPath.SetPoint(index, v1.X, v1.Y);
			}
			picture.Move(disc.StartPosition.X, disc.StartPosition.Z);
			return picture;
		}
	}
}
