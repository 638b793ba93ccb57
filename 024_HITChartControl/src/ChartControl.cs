/*
 * Shows a Telerik chart in a Windows Forms window and keeps a record of the data plotted on it.
 * The constructor runs the designer setup, which fixes the axis ranges, then sets the title and
 * axis labels from its arguments. AddChartSeries turns each point into a Telerik series item, adds
 * that series to the chart, and stores the same inputs in chartSeriesList, which callers read
 * through the ChartSeries property. GetImage renders the chart with every series added so far.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Telerik.WinControls.UI;
using Telerik.Charting.Styles;
using Telerik.Charting;
using SellaVia.Math;


namespace HIT.ChartControl
{
    public partial class ChartControl : Form
    {
        private List<ChartSeries> chartSeriesList = new List<ChartSeries>();

        public ChartControl(string header, string XAxisLabel, string YAxisLabel)
        {
            // This must run first because it creates chart; the lines below then replace the
            // designer's label text.
            InitializeComponent();
            chart.ChartTitle.TextBlock.Text = header;
            chart.PlotArea.XAxis.AxisLabel.TextBlock.Text = XAxisLabel;
            chart.PlotArea.YAxis.AxisLabel.TextBlock.Text = YAxisLabel;
            chart.PlotArea.XAxis.AxisLabel.Visible = true;
            chart.PlotArea.YAxis.AxisLabel.Visible = true;
            chart.Legend.Appearance.Location = LabelLocation.Bottom;
        }

        public List<ChartSeries> ChartSeries
        {
            get
            {
                return chartSeriesList;
            }
        }
        public void AddChartSeries(List<PointD> points, string name, System.Drawing.Color color, string type)
        {
            Telerik.Charting.ChartSeries chartSeries = new Telerik.Charting.ChartSeries();
            chartSeries.Appearance.LabelAppearance.Visible = false; // Don't show y values
            chartSeries.Appearance.FillStyle.MainColor = color;
            chartSeries.Name = name;
            // Any type string other than "Spline" or "Bar" becomes a Spline series.
            chartSeries.Type = getSeriesTypeByString(type);
            foreach (PointD point in points)
            {
                chartSeries.Items.Add(new ChartSeriesItem(point.X, point.Y));
            }
            chart.Series.Add(chartSeries);
            // Stores the caller's own points list, so later changes to that list show up here but
            // are not drawn on the chart.
            chartSeriesList.Add(new HIT.ChartControl.ChartSeries(points, name, color, type));
        }

        public System.Drawing.Image GetImage()
        {
            return chart.GetBitmap();
        }

        private ChartSeriesType getSeriesTypeByString(string type)
        {
            // Matching is case-sensitive, so "bar" also gives Spline.
            switch (type)
            {
                case "Spline":
                    return ChartSeriesType.Spline;
                case "Bar":
                    return ChartSeriesType.Bar;
                default: 
                    return ChartSeriesType.Spline;
            }
        }
    }
}
