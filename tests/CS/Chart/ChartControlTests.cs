/*
 * Builds a chart with a four-point spline and a one-point bar, renders it to a bitmap without
 * showing it, and checks where the series' pixels land. GridLines finds the black major grid lines
 * by counting exactly black pixels along each column or row. The first and last lines found then
 * map data values to pixels linearly. InkNear looks for the exact series colour in a 5×5 square
 * around a mapped point, which allows for rounding and line width.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using SellaVia.Math;
using Xunit;

namespace HIT.Tests.Chart
{
    public class ChartControlTests
    {
        // As 042's GetPsiValuesChart uses it: never shown, only its image taken.
        [Fact]
        public void GetImageDrawsTheSeriesWhereTheFixedAxisRangesPutThem()
        {
            var spline = new List<PointD> { new PointD(120, 0.14), new PointD(180, 0.158), new PointD(240, 0.169), new PointD(300, 0.176) };
            var bar = new List<PointD> { new PointD(200, 0.05) };
            using (var chart = new HIT.ChartControl.ChartControl("Ψ Values", "Dicke der Fassadendämmung t1 [mm]", "Ψ [W/(mK)]"))
            {
                chart.AddChartSeries(spline, "Spline", Color.Blue, "Spline");
                chart.AddChartSeries(bar, "Bar", Color.Red, "Bar");
                var image = (Bitmap)chart.GetImage();

                // The rendered image has the size of the chart's first child control, so pixel
                // positions are measured in that control's space.
                Assert.Equal(chart.Controls[0].Size, image.Size);
                // The black major grid lines: X 100..320 step 20, Y 0..0.18 step 0.02.
                List<int> columns = GridLines(image.Width, image.Height, (a, b) => image.GetPixel(a, b));
                List<int> rows = GridLines(image.Height, image.Width, (a, b) => image.GetPixel(b, a));
                // Twelve columns follow from (320 − 100) / 20 + 1; ten rows follow from 0.18 /
                // 0.02 + 1.
                Assert.Equal(12, columns.Count);
                Assert.Equal(10, rows.Count);
                // Linear map from 100 at the first column to 320 at the last; for example, 210
                // lands halfway between them.
                Func<double, int> x = v => (int)Math.Round(columns[0] + (v - 100) / 220 * (columns[11] - columns[0]));
                // Inverted because image rows grow downwards: rows[9], the lowest line, is value
                // 0, and rows[0] is 0.18.
                Func<double, int> y = v => (int)Math.Round(rows[9] - v / 0.18 * (rows[9] - rows[0]));

                foreach (PointD p in spline)
                    Assert.True(InkNear(image, x(p.X), y(p.Y), Color.Blue), $"no spline ink at {p.X}/{p.Y}");
                // The bar is filled from near the axis up to its value: red appears low down and 2
                // px below the 0.05 level, but not 4 px above it.
                Assert.True(InkNear(image, x(200), y(0.01), Color.Red));
                Assert.True(InkNear(image, x(200), y(0.05) + 2, Color.Red));
                Assert.False(InkNear(image, x(200), y(0.05) - 4, Color.Red));
            }
        }

        private static List<int> GridLines(int length, int across, Func<int, int, Color> pixel)
        {
            int[] black = Enumerable.Range(0, length).Select(i => Enumerable.Range(0, across).Count(j => pixel(i, j).ToArgb() == Color.Black.ToArgb())).ToArray();
            int max = black.Max();
            var lines = new List<int>();
            for (int i = 0; i < length; i++)
                if (black[i] >= max / 2 && (i == 0 || black[i - 1] < max / 2))
                    lines.Add(i);
            return lines;
        }

        private static bool InkNear(Bitmap image, int x, int y, Color color)
        {
            // Bitmap.GetPixel throws for coordinates outside the image, so a mapped point within 2
            // px of the border would fail here rather than return false.
            for (int i = x - 2; i <= x + 2; i++)
                for (int j = y - 2; j <= y + 2; j++)
                    if (image.GetPixel(i, j).ToArgb() == color.ToArgb())
                        return true;
            return false;
        }
    }
}
