/*
 * A polygon that can paint gradient bands under its normal drawing. When ColourGradient is set,
 * Draw pairs vertices from both ends of the point list into four-point quads. Each quad is filled
 * with a linear Color1-to-Color2 brush in screen coordinates, and the base polygon is drawn
 * afterwards.
 */
using SellaVia.Math;
using SellaVia.ViewGraphic;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace HIT.Graphic.Sc
{
	internal class vp_PolygonWithColourGradient : vp_Polygon
	{
		public Color Color1 {get;set;} = Color.Gray;

		public Color Color2 { get; set; } = Color.LightGray;

		public vp_PolygonWithColourGradient()
		{ }

		public bool ColourGradient { get; set; }

		/// <summary>
		/// The bands are filled before base.Draw, so the base polygon is drawn over them.
		/// </summary>
		public override void Draw(ref Graphics objG)
		{
			if (ColourGradient)
			{
				// Worked example: Count 8 gives it = 4, so i runs 0..2 and the quads are
				// (0,1,6,7), (1,2,5,6) and (2,3,4,5). With fewer than 4 points no band is drawn.
				var max = Count;
				var it = max / 2;
				for (int i = 0; i <= it - 2; i++)
				{
					DrawBrush(objG, this[i], this[i + 1], this[max - i - 2], this[max - i - 1], Color1, Color2);
				}
			}
			base.Draw(ref objG);
		}
		private void DrawBrush(Graphics g, vp_Point p1, vp_Point p2, vp_Point p3, vp_Point p4, Color Color1, Color Color2)
		{
			PointF[] pf = new PointF[4];
			// TransformPoint fills XDraw and YDraw, the screen positions used for filling.
			Viewport.TransformPoint(p1);
			pf[0] = new PointF(p1.XDraw, p1.YDraw);
			Viewport.TransformPoint(p2);
			pf[1] = new PointF(p2.XDraw, p2.YDraw);
			Viewport.TransformPoint(p3);
			pf[2] = new PointF(p3.XDraw, p3.YDraw);
			Viewport.TransformPoint(p4);
			pf[3] = new PointF(p4.XDraw, p4.YDraw);
			var mid = MidPoint(pf[0], pf[1]);
			Vector2D A = new Vector2D(pf[0].X, pf[0].Y);
			Vector2D B = new Vector2D(pf[1].X, pf[1].Y);
			Vector2D C = new Vector2D(pf[2].X, pf[2].Y);
			Vector2D D = new Vector2D(pf[3].X, pf[3].Y);
			Vector2D MP = new Vector2D(mid.X, mid.Y);
			// The gradient starts at the midpoint of edge p1-p2 and runs along that edge's normal,
			// scaled by half the shorter of the side lengths A-D and B-C.
			var dis = System.Math.Min(VectorGeo.Distance(A, D), VectorGeo.Distance(B, C));
			Vector2D normal = (B - A).Normal;
			normal = normal * (dis / 2);
			normal = normal + MP;
			var pp = new PointF((float)normal.X, (float)normal.Y);
			LinearGradientBrush linearGradientBrush = new LinearGradientBrush(mid, pp, Color1, Color2);
			// TileFlipX mirrors the gradient past its end point, so the colour runs back from
			// Color2 toward Color1 instead of restarting.
			linearGradientBrush.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX;
			g.FillPolygon(linearGradientBrush, pf);
		}
		private PointF MidPoint(PointF p1, PointF p2)
		{
			return new PointF((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2);
		}
	}
}
