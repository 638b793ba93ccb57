// Stand-in for Telerik UI for WinForms, RadChart (legacy chart, Telerik.WinControls.RadChart.dll):
// the chart parts, series and styles the program sets. RadChart.cs draws them.
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using Telerik.Charting.Styles;

namespace Telerik.Charting.Styles
{
    public enum AlignedPositions { None = 0, Top = 2, Bottom = 512 }

    public enum ChartAxisLayoutMode { Normal }

    public enum LabelLocation { InsidePlotArea, OutsidePlotArea, Bottom }

    public class Position
    {
        public AlignedPositions AlignedPosition { get; set; }
    }

    public class FillStyle
    {
        public Color MainColor { get; set; } = Color.White;
        public Color SecondColor { get; set; } = Color.White;
    }

    public class StyleBorder
    {
        public float Width { get; set; } = 1f;
    }

    /// <summary>Appearance of a chart part (chart, plot area, texts, legend).</summary>
    public class StyleChart
    {
        public StyleBorder Border { get; } = new StyleBorder();
        public FillStyle FillStyle { get; } = new FillStyle();
        public Position Position { get; } = new Position();
        public LabelLocation Location { get; set; } = LabelLocation.OutsidePlotArea;
        public bool Visible { get; set; } = true;
    }

    public class StyleGridLine
    {
        public Color Color { get; set; } = Color.Gray;
        public bool HideWithAxis { get; set; } = true;
        public DashStyle PenStyle { get; set; } = DashStyle.Solid;
        public float Width { get; set; } = 1f;
    }

    public class StyleAxis
    {
        public StyleGridLine MajorGridLines { get; } = new StyleGridLine();
        public StyleGridLine MinorGridLines { get; } = new StyleGridLine();
    }

    public class StyleSeries
    {
        public StyleChart LabelAppearance { get; } = new StyleChart();
        public FillStyle FillStyle { get; } = new FillStyle();
    }
}

namespace Telerik.Charting
{
    /// <summary>
    /// Only two types exist here; Telerik's ChartSeriesType also has line, area, pie and other
    /// series types.
    /// </summary>
    public enum ChartSeriesType { Bar, Spline }

    public class ChartSeriesItem
    {
        public ChartSeriesItem(double x, double y)
        {
            XValue = x;
            YValue = y;
        }
        public double XValue { get; set; }
        public double YValue { get; set; }
    }

    public class ChartSeries
    {
        public string Name { get; set; }
        public ChartSeriesType Type { get; set; } = ChartSeriesType.Bar;
        public StyleSeries Appearance { get; } = new StyleSeries();
        public List<ChartSeriesItem> Items { get; } = new List<ChartSeriesItem>();
    }

    public class ChartTextBlock
    {
        public string Text { get; set; } = "";
        public StyleChart Appearance { get; } = new StyleChart();
    }

    public class ChartTitle
    {
        public ChartTextBlock TextBlock { get; } = new ChartTextBlock();
    }

    public class ChartAxisLabel
    {
        public bool Visible { get; set; }
        public ChartTextBlock TextBlock { get; } = new ChartTextBlock();
    }

    public class ChartAxis
    {
        public StyleAxis Appearance { get; } = new StyleAxis();
        /// <summary>An axis left on AutoScale grows by whole steps to take in values above MaxValue.</summary>
        public bool AutoScale { get; set; } = true;
        public ChartAxisLabel AxisLabel { get; } = new ChartAxisLabel();
        public bool IsZeroBased { get; set; } = true;
        public ChartAxisLayoutMode LayoutMode { get; set; }
        public double MinValue { get; set; }
        public double MaxValue { get; set; } = 1;
        public double Step { get; set; }
    }

    public class ChartEmptySeriesMessage
    {
        public bool Visible { get; set; } = true;
        public StyleChart Appearance { get; } = new StyleChart();
    }

    public class ChartPlotArea
    {
        public StyleChart Appearance { get; } = new StyleChart();
        public ChartEmptySeriesMessage EmptySeriesMessage { get; } = new ChartEmptySeriesMessage();
        public ChartAxis XAxis { get; } = new ChartAxis();
        public ChartAxis YAxis { get; } = new ChartAxis();
    }

    public class ChartLegend
    {
        public StyleChart Appearance { get; } = new StyleChart();
    }
}
