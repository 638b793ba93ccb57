/*
 * Draws capacity bands as light blue rectangles, each with a numbered marking. HeightScale
 * multiplies only vertical values, so it must be set before Add.
 */
using System;
using System.Drawing;

using SellaVia.ViewGraphic;
using HIT.Graphic;

namespace HIT.Printing.Fem.ViewGraphic
{
    internal sealed class CapacityPartPicture : vp_PartPicture
    {
        public CapacityPartPicture()
        {
        }

        public double HeightScale { get; set; }

        private RectangleF getBounds(IElementCapacity capacity)
        {
            // Min gives the y origin and |Max − Min| the height; e.g. Start 1, End 3, Min 2, Max 5
            // and scale 10 give origin (1, 20) and size 2 by 30.
            var location = new PointF((float)capacity.Start, (float)(capacity.Min * HeightScale));
            var width = (float)(capacity.End - capacity.Start);
            var height = (float)(Math.Abs(capacity.Max - capacity.Min) * HeightScale);
            var size = new SizeF(width, height);
            return new RectangleF(location, size);
        }

        public void Add(IElementCapacity capacity)
        {
            var rect = getBounds(capacity);
            var rectangle = new vp_Rectangle();
            base.Add(rectangle);
            rectangle.FillColor = Color.LightBlue;
            rectangle.SetValue(capacity.Start, capacity.Max * HeightScale, capacity.End, capacity.Min * HeightScale);

            double diameter = 7.5;
            var marking = new PositionMarking(diameter);
            base.Add(marking);
            // The marking sits one diameter left of the band's horizontal center, a third of the
            // height above the band's origin.
            marking.SetValues(rect.X + rect.Width / 2f - diameter, rect.Y + rect.Height / 3f,
                capacity.LegendNumber.ToString(), string.Empty);
            // A flat band has zero height, and its marking is moved behind the other items.
            if (capacity.Max == capacity.Min)
                this.BringToBack(marking);
        }
    }
}
