/*
 * Assembles one printable FEM diagram on a viewport from child pictures for capacities and forces,
 * an optional base line and a legend. The HeightScale setter passes the scale to both child
 * pictures, so set it before Forces and Capacities, which reuse that scale when they rebuild their
 * picture. The Forces, Capacities and Legend setters each call SetMinMax after they change
 * content, and Print resets and rescales the viewport before drawing.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using SellaVia.ViewGraphic;

namespace HIT.Printing.Fem.ViewGraphic
{
    internal class FemPrintGraphic : vp_PartPicture, IFemPrintGraphic, IDisposable
    {
        private vp_Line m_baseLine;
        private readonly FemForcesPartPicture m_femForces;
        private readonly CapacityPartPicture m_capacities;
        private readonly LegendPartPicture m_legend;
        private List<IElementLegend> m_elementLegend;
        private double m_HeightScale = 1d;
        public List<string> Hints { get; set; } = new();
        public FemPrintGraphic(vp_Viewport viewport) : base(viewport)
        {
            m_femForces = new FemForcesPartPicture() { Viewport = viewport };
            m_capacities = new CapacityPartPicture() { Viewport = viewport };
            m_legend = new LegendPartPicture() { Viewport = viewport };
            // Capacities are added before forces, so they come first in the collection.
            Add(m_capacities);
            Add(m_femForces);
        }
        public List<IElementLegend> Legend
        {
            get => m_elementLegend;
            set
            {
                m_elementLegend = value;
                m_legend.Clear();
                // SetMinMax runs before Bounds.Y is read below, so the legend is placed against
                // the current content.
                SetMinMax();
                m_legend.Legend = value;
                m_legend.MoveTo(0, Bounds.Y);
                // The legend starts at Bounds.Y and then moves down its own height plus a 20-unit
                // gap.
                m_legend.Move(0, -(m_legend.Bounds.Height+20));
            }
        }
        public double HeightScale
        {
            get => m_HeightScale;
            set
            {
                m_HeightScale = value;
                m_femForces.HeightScale = value;
                m_capacities.HeightScale = value;
            }
        }
        public double DiagramWidth
        {
            set
            {
                // The line is created on the first set and reused, so later sets only move its end
                // to X = value.
                if (m_baseLine is null)
                {
                    m_baseLine = new vp_Line();
                    Add(m_baseLine);
                }
                m_baseLine.SetValue(new vp_Point(), new vp_Point() { X = value });
            }
        }
        public string Header { get; set; }
        /// <summary>
        /// The previous forces are cleared first, and each inner sequence gets its own pair of
        /// envelope polylines.
        /// </summary>
        public IEnumerable<IEnumerable<IFemGraphicForce>> Forces
        {
            set
            {
                m_femForces.Clear();
                foreach (var array in value)
                {
                    m_femForces.Add(array);
                }
                SetMinMax();
            }
        }
        public IEnumerable<IElementCapacity> Capacities
        {
            set
            {
                m_capacities.Clear();
                foreach (var capacity in value)
                {
                    m_capacities.Add(capacity);
                }
                SetMinMax();
            }
        }

        void IFemPrintGraphic.Print(Graphics g)
        {
            // Nothing is printed while the collection is empty.
            if (Collection.Count > 0)
            {
                Reset();
                Print(ref g);
            }
        }
        public void SetBounds(float BaseX, float BaseY, float Width, float Height, bool Refresh = false)
        {
            // All SetBounds overloads end here and only resize the viewport; the drawn content is
            // left as it is.
            Viewport.Size(BaseX, BaseY, Width, Height, Refresh);
        }
        public void SetBounds(PointF location, SizeF size, bool Refresh = false)
        {
            SetBounds(location.X, location.Y, size.Width, size.Height, Refresh);
        }
        public void SetBounds(RectangleF rect, bool Refresh = false) => this.SetBounds(rect.Location, rect.Size, Refresh);
        public override void Reset()
        {
            // The viewport and then the picture are reset, and the scale is set last so it is
            // computed on the reset state.
            Viewport.Reset();
            base.Reset();
            Viewport.SetScale();
        }
    }
}
