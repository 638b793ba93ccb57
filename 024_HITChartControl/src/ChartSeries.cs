/*
 * Holds the points, name, color and type text of one series exactly as they were passed to
 * AddChartSeries, so the plotted data can be read back later.
 */
using System;
using System.Collections.Generic;
using SellaVia.Math;

namespace HIT.ChartControl
{
    public class ChartSeries
    {
        public ChartSeries(List<PointD> points, string name, System.Drawing.Color color, string type)
        {
            this.Points = points;
            this.Name = name;
            this.Color = color;
            this.Type = type;
        }
        public List<PointD> Points { get; set; }
        public string Name { get; set; }
        public System.Drawing.Color Color { get; set; }
        public string Type { get; set; }
    }
}
