/*
 * Lists legend entries as numbered markings with each entry's text. Setting Legend clears any
 * earlier markings before it adds new ones.
 */
using System.Collections.Generic;

using SellaVia.ViewGraphic;
using HIT.Graphic;

namespace HIT.Printing.Fem.ViewGraphic
{
    public class LegendPartPicture : vp_PartPicture
    {
        public LegendPartPicture() : base()
        {
        }

        public List<IElementLegend> Legend
        {
            set
            {
                if (Collection.Count > 0)
                {
                    this.Clear();
                }
                for (int i = 0; i < value.Count; i++)
                {
                    double diameter = 7.5;
                    var legend = new PositionMarking(diameter);
                    base.Add(legend);
                    // Markings stack downward 1.05 × 2 diameters apart, so entry i sits at y =
                    // −15.75·i; e.g. the third entry is at −31.5 and is numbered 3.
                    legend.SetValues(0, 1.05 * diameter * 2 * -i, (i + 1).ToString(), value[i].Marking);
                }
            }
        }
    }
}
