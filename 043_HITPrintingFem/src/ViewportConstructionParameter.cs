/*
 * Holds viewport options for printing: fax optimization, black-and-white coloring and the font.
 */
using System.Drawing;

namespace HIT.Printing.Fem
{
    internal class ViewportConstructionParameter : IViewportConstructionParameter
    {
        public ViewportConstructionParameter()
        {

        }
        public bool OptimizedForFax { get; set; }
        public bool ColorBlackWhite { get; set; }
        public Font Font { get; set; }
    }
}
