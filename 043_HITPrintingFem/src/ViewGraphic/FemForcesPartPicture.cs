/*
 * Draws one or more sets of forces as a diagram. Each force gets a red vertical line from the
 * base, and red polylines join all scaled max points and all scaled min points. Green labels mark
 * both ends.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using SellaVia.ViewGraphic;

namespace HIT.Printing.Fem.ViewGraphic
{
    internal sealed class FemForcesPartPicture : vp_PartPicture
    {
        public FemForcesPartPicture()
        {
        }

        public double HeightScale { get; set; }

        /// <summary>
        /// Each call adds two new polylines, so each set of forces gets its own envelope.
        /// </summary>
        public void Add(IEnumerable<IFemGraphicForce> forces)
        {
            var polyLineMax = new vp_PolyLine();
            Add(polyLineMax);
            polyLineMax.SetLineWidth(2, 0.2f);
            polyLineMax.LineColor = Color.Red;

            var polyLineMin = new vp_PolyLine();
            Add(polyLineMin);
            polyLineMin.SetLineWidth(2, 0.2f);
            polyLineMin.LineColor = Color.Red;

            foreach (var force in forces)
            {
                var drawingLine = new vp_Line();
                Add(drawingLine);
                drawingLine.LineColor = Color.Red;

                // Clamping to zero keeps each line touching the base; e.g. Min 2, Max 5 and scale
                // 10 draw from 0 to 50, while Min −3, Max 4 draw from −30 to 40.
                drawingLine.SetValue(force.Offset, Math.Min(0, force.Min * HeightScale), force.Offset,
                    Math.Max(0, force.Max * HeightScale));

                polyLineMax.NewPoint(force.Offset, force.Max * HeightScale);
                var max = new vp_Text();
                Add(max);
                max.DirectionAlignment = vp_Text.DirectionTextAlign.Parallel;
                // Far here and Near for the min label align the two labels to opposite sides of
                // their points.
                max.VerticalAlignment = StringAlignment.Far;
                max.Color = Color.Green;
                max.SetValue(force.Offset, force.Max * HeightScale, force.MaxText);

                polyLineMin.NewPoint(force.Offset, force.Min * HeightScale);
                var min = new vp_Text();
                Add(min);
                min.DirectionAlignment = vp_Text.DirectionTextAlign.Parallel;
                min.VerticalAlignment = StringAlignment.Near;
                min.Color = Color.Green;
                min.SetValue(force.Offset, force.Min * HeightScale, force.MinText);
            }
        }
    }
}
