/*
 * Declares the contracts the FEM printing code works through. A factory turns a position and a
 * selection into disposable print graphics. Force and capacity generators return their results as
 * lists through out parameters, and each takes a side selector that maps a point to a float.
 * Bearings, nodes, capacity bands and legend rows are exposed only through getters, except a
 * node's Position, which can also be set. Units and viewport options come in through their own
 * settings interfaces.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;

namespace HIT.Printing.Fem
{
    /// <summary>One printable FEM diagram (042 prints Header, the picture, Legend and Hints).</summary>
    public interface IFemPrintGraphic : IDisposable
    {
        string Header { get; }
        List<IElementLegend> Legend { get; }
        List<string> Hints { get; }
        void SetBounds(RectangleF rect, bool Refresh = false);
        void Print(Graphics g);
    }

    /// <summary>One force station of a curve.</summary>
    public interface IFemGraphicForce
    {
        double Max { get; }
        string MaxText { get; }
        double Min { get; }
        string MinText { get; }
        double Offset { get; }
    }

    /// <summary>A bearing as an ordered list of nodes.</summary>
    public interface IFeBearing
    {
        double Width { get; }
        IEnumerable<IFeBearingNode> Nodes { get; }
        bool IsCase3PointBearing { get; }
    }

    /// <summary>A bearing node with its force ranges.</summary>
    public interface IFeBearingNode
    {
        PointF Position { get; set; }
        /// <summary>
        /// Each node gives its forces as min/max pairs: shear and moment per meter as line
        /// quantities, and shear and moment as point quantities.
        /// </summary>
        IMinMax<Lineload> ShearForcePerMeter { get; }
        IMinMax<LineMoment> MomentForcePerMeter { get; }
        IMinMax<Pointload> ShearForce { get; }
        IMinMax<PointMoment> MomentForce { get; }
    }

    /// <summary>A capacity band of one element.</summary>
    public interface IElementCapacity
    {
        double Start { get; }
        double End { get; }
        double Min { get; }
        double Max { get; }
        int LegendNumber { get; }
    }

    /// <summary>One legend row.</summary>
    public interface IElementLegend
    {
        string Position { get; }
        string Type { get; }
        string Marking { get; }
    }

    /// <summary>
    /// A pair of extreme values of one quantity type, as the bearing node uses for each of its four
    /// forces.
    /// </summary>
    public interface IMinMax<T>
    {
        T Min { get; }
        T Max { get; }
    }

    public interface IViewportConstructionParameter
    {
        bool OptimizedForFax { get; }
        bool ColorBlackWhite { get; }
        Font Font { get; }
    }

    public interface IMeasurementSettings
    {
        MeasurementUnit<Linear> LinearUnit { get; }
        MeasurementUnit<Linear> LinearDisplayUnit { get; }
        MeasurementUnit<Pointload> PointloadUnit { get; }
        MeasurementUnit<PointMoment> PointMomentUnit { get; }
        MeasurementUnit<Lineload> LineloadUnit { get; }
        MeasurementUnit<LineMoment> LineMomentUnit { get; }
    }

    public interface IElementLegendPositionProvider
    {
        string GetPosition(IHitElement element);
    }

    public interface ICaseGraphicFactory
    {
        IEnumerable<IFemPrintGraphic> GetGraphics(HitPosition position, IHitSelection selection, IViewportConstructionParameter viewportParameters);
    }

    public interface IForceGenerator
    {
        /// <summary>
        /// Generate hands back two lists through out parameters, vForces and mForces, each holding
        /// one enumeration of force stations per entry. The caller supplies sideSelector to turn a
        /// point into a float.
        /// </summary>
        void Generate(HitPosition position, IEnumerable<IFeBearing> bearings, Func<PointF, float> sideSelector,
            out List<IEnumerable<IFemGraphicForce>> vForces, out List<IEnumerable<IFemGraphicForce>> mForces);
    }

    public interface ICapacityGenerator
    {
        /// <summary>
        /// Fills four out lists from the laying sections: capacity bands and legend rows, each
        /// split into a v set and an m set.
        /// </summary>
        void Generate(HitPosition position, IEnumerable<ILayingSection> layingSections, Func<PointF, float> sideSelector,
            out List<IElementCapacity> vCapacities, out List<IElementCapacity> mCapacities,
            out List<IElementLegend> vLegend, out List<IElementLegend> mLegend);
    }
}

// Namespaces the factories import; no type of theirs is used.
namespace HIT.Printing.Fem.Contract { }
namespace HIT.Printing.Fem.Model { }
namespace HIT.Printing.Fem.Extensions { }
namespace HIT.Printing.Fem.Factories.Calc { }
namespace HIT.Printing.Fem.Factories.Providers { }
