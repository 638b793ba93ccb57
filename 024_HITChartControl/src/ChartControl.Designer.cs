using Telerik.Charting;
using Telerik.Charting.Styles;
using Telerik.WinControls.UI;

namespace HIT.ChartControl
{
    partial class ChartControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.chart = new Telerik.WinControls.UI.RadChart();
            ((System.ComponentModel.ISupportInitialize)(this.chart)).BeginInit();
            this.SuspendLayout();
            // 
            // chart
            // 
            this.chart.Appearance.Border.Width = 0F;
            this.chart.Location = new System.Drawing.Point(0, 0);
            this.chart.Name = "chart";
            this.chart.PlotArea.Appearance.FillStyle.MainColor = System.Drawing.Color.White;
            this.chart.PlotArea.Appearance.FillStyle.SecondColor = System.Drawing.Color.Gainsboro;
            this.chart.PlotArea.EmptySeriesMessage.Appearance.Visible = true;
            this.chart.PlotArea.EmptySeriesMessage.Visible = true;
            this.chart.PlotArea.XAxis.Appearance.MajorGridLines.Color = System.Drawing.Color.Black;
            this.chart.PlotArea.XAxis.Appearance.MajorGridLines.HideWithAxis = false;
            this.chart.PlotArea.XAxis.Appearance.MajorGridLines.PenStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.chart.PlotArea.XAxis.Appearance.MajorGridLines.Width = 0.5F;
            this.chart.PlotArea.XAxis.AutoScale = false;
            this.chart.PlotArea.XAxis.AxisLabel.TextBlock.Appearance.Position.AlignedPosition = Telerik.Charting.Styles.AlignedPositions.Top;
            this.chart.PlotArea.XAxis.AxisLabel.TextBlock.Text = "Dicke der Fassadendämmung t1 [mm]";
            this.chart.PlotArea.XAxis.IsZeroBased = false;
            this.chart.PlotArea.XAxis.LayoutMode = Telerik.Charting.Styles.ChartAxisLayoutMode.Normal;
            this.chart.PlotArea.XAxis.MaxValue = 320;
            this.chart.PlotArea.XAxis.MinValue = 100;
            this.chart.PlotArea.XAxis.Step = 20;
            this.chart.PlotArea.YAxis.Appearance.MajorGridLines.Color = System.Drawing.Color.Black;
            this.chart.PlotArea.YAxis.Appearance.MajorGridLines.HideWithAxis = false;
            this.chart.PlotArea.YAxis.Appearance.MajorGridLines.PenStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.chart.PlotArea.YAxis.Appearance.MajorGridLines.Width = 0.5F;
            this.chart.PlotArea.YAxis.Appearance.MinorGridLines.Color = System.Drawing.Color.Gray;
            this.chart.PlotArea.YAxis.Appearance.MinorGridLines.Width = 0.5F;
            this.chart.PlotArea.YAxis.AxisLabel.TextBlock.Text = "Ψ [W/(mK)]";
            this.chart.PlotArea.YAxis.MaxValue = 0.18;
            this.chart.PlotArea.YAxis.Step = 0.02;
            this.chart.Size = new System.Drawing.Size(892, 491);
            this.chart.TabIndex = 0;
            // 
            // ChartControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(891, 493);
            this.Controls.Add(this.chart);
            this.Name = "ChartControl";
            this.Text = "ChartControl";
            ((System.ComponentModel.ISupportInitialize)(this.chart)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Telerik.WinControls.UI.RadChart chart;
    }
}
