using System.Drawing;

namespace SellaVia.Clipping
{
    /// <summary>
    /// Represents a line that can be clipped or otherwise analyzed in 2D space.
    /// </summary>
    public sealed class Line
    {
        /// <summary>
        /// Initializes a new instance of the Line class.
        /// </summary>
        private Line()
        {
        }
        /// <summary>
        /// Führt ein Clipping mit dem cohan-sutherland-Algorithmus für eine<br />
        /// Line mit dem StartPunkt p0 & Endpunkt p1 durch.<br />
        /// Mit Übergabe der ClippingGrenzen (xmin,ymin) & ( xmax,ymax) wird das<br />
        /// Ergebnis(LineClip) bestimmt:<br />
        /// - Line ganz innerhalb => gibt True zurück<br />
        /// - Line ganz ausserhalb => Gibt False zurück<br />
        /// - Line teilweise innerhalb => wird auf Clipping = Line geschnitten => gibt True zurück<br />
        /// </summary>
        public static bool CohanSutherland(ref double x0, ref double y0, ref double x1, ref double y1, double xmin, double ymin, double xmax, double ymax)
        {
            bool bShow = false;
            bool bDone = false;
            double x = 0, y = 0;

            // Outcodes are computed once here; after that, only the endpoint that was moved gets
            // its outcode recomputed.
            int outcode0 = computeOutcode(x0, y0, xmin, ymin, xmax, ymax);
            int outcode1 = computeOutcode(x1, y1, xmin, ymin, xmax, ymax);

            do
            {
                // If both codes are zero, the segment lies inside the window, border included, and
                // is accepted unchanged.
                if ((outcode0 == 0) && (outcode1 == 0)) // both inside
                {
                    bShow = true;
                    bDone = true;
                }
                else if ((outcode0 & outcode1) != 0)	// both outside	on same side
                {
                    bDone = true;
                }
                else
                {
                    int iOutsidePoint;  // Welcher Punkt liegt ausserhalb des Clippingbereiches
                    // When both endpoints are outside, p0 is moved first. p1 is only moved once p0
                    // has reached the window.
                    if (outcode0 != 0)
                        iOutsidePoint = outcode0;
                    else
                        iOutsidePoint = outcode1;

                    // Top and bottom are tried before right and left. For a corner code such as
                    // 0x05 (top and right), the side block below overwrites this result, and the
                    // remaining bits are handled on a later pass.
                    if ((iOutsidePoint & 1) == 1)   // Oberen Bereich geclipped
                    {   // Lotfusspunkt wird als neue Point inretriert=> neuer outcode berechnet
                        // y1 - y0 is never zero here. This endpoint is above ymax, and if the
                        // other endpoint were above ymax too, the shared-bit test would already
                        // have ended the loop.
                        x = x0 + (x1 - x0) * (ymax - y0) / (y1 - y0);
                        y = ymax;
                    }
                    else if ((iOutsidePoint & 2) == 2)  // unteren Bereich geclipped
                    {
                        x = x0 + (x1 - x0) * (ymin - y0) / (y1 - y0);
                        y = ymin;
                    }

                    // Example with window 0..10 and p0 (-5,5), p1 (5,5): code 8 gives y = 5 +
                    // 0*(0+5)/10 = 5 and x = 0. The next pass accepts the segment (0,5)-(5,5).
                    if ((iOutsidePoint & 4) == 4)   // Recten Bereich geclipped
                    {
                        y = y0 + (y1 - y0) * (xmax - x0) / (x1 - x0);
                        x = xmax;
                    }
                    else if ((iOutsidePoint & 8) == 8)  // Linken Bereich geclipped
                    {
                        y = y0 + (y1 - y0) * (xmin - x0) / (x1 - x0);
                        x = xmin;
                    }

                    //Point outintersections
                    if (iOutsidePoint == outcode0)
                    {
                        // The outside endpoint is moved onto the window edge. Each move removes at
                        // least one outcode bit, so the loop ends in accept or reject.
                        x0 = x;
                        y0 = y;
                        outcode0 = computeOutcode(x0, y0, xmin, ymin, xmax, ymax);
                    }
                    else
                    {
                        x1 = x;
                        y1 = y;
                        outcode1 = computeOutcode(x1, y1, xmin, ymin, xmax, ymax);
                    }
                }
            } while (!bDone);
            // The ref coordinates hold the clipped segment when this returns true. When it returns
            // false, they may already have been partly moved.
            return bShow;
        }
        /// <summary>
        /// Berechnet die OutCodes für einen Punkt (x,y) bezogen auf die Clippinggrenzen Xmin,Ymin & Xmax,Ymax.<br />
        /// Binärcodierung des OutCodes<br />
        ///   0   0   0   0<br />
        /// _ ____ ____ ____ ____<br />
        /// 0x08 0x04 0x02 0x01<br />
        /// left|right|bottom | top<br />
        /// Return:<br />
        /// - 0 inside<br />
        /// - Out of window (Outcode or-verknüpft<br />
        /// Bsp. Punkt out of window Oben/Rechts = 0x05<br />
        /// </summary>
        private static int computeOutcode(double x, double y, double xmin, double ymin, double xmax, double ymax)
        {
            // A point exactly on a border gets no bit because the comparisons are strict. Top
            // means y above ymax.
            int oc = 0;

            // The else-if branches mean at most one vertical and one horizontal bit is ever set.
            if (y > ymax) oc |= 1;   //top
            else if (y < ymin) oc |= 2;  //bottom
            if (x > xmax) oc |= 4;   //right
            else if (x < xmin) oc |= 8;  //left
            return oc;
        }
    }
}
