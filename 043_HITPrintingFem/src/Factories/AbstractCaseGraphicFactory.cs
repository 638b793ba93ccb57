/*
 * Builds the printable FEM diagrams for a position: a shear (v) and a moment (m) graphic along X,
 * each carrying forces, element capacities, legends, a header and hints. The public GetGraphics
 * turns viewport parameters into a viewport and unions the X and Y graphics, and the base class
 * produces only X graphics. On the X path, bearings are filtered by type and compressed to the
 * diagram width. ForceGenerator, CapacityGenerator and HeaderGenerator then produce the diagram
 * data, and a single height scale is shared by both graphics. Subclasses change the result through
 * the virtual hooks for bearings, offsets, widths and graphics.
 */
using SellaVia.FEM;
using SellaVia.Measurement;
using SellaVia.ViewGraphic;
using HIT.Printing.Fem.Compressors;
using HIT.Printing.Fem.Generators;
using HIT.Printing.Fem.ViewGraphic;
using HIT.Project;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using HIT.Contract;
using SellaVia.Common;


namespace HIT.Printing.Fem.Factories
{
    internal abstract class AbstractCaseGraphicFactory : ICaseGraphicFactory
    {
        private IServiceProvider m_ServiceContainer;
        /// <summary>
        /// Maps a unit symbol to its numeric format string; GetFormat falls back to "0.00" for any
        /// symbol not listed here.
        /// </summary>
        private Dictionary<string, string> m_MeasurementFormatString = new Dictionary<string, string>();

        public AbstractCaseGraphicFactory(IServiceProvider serviceContainer)
        {
            m_ServiceContainer = serviceContainer;
            m_MeasurementFormatString.Add("m", "0.00");
            m_MeasurementFormatString.Add("cm", "0.#");
            m_MeasurementFormatString.Add("mm", "0");
            m_MeasurementFormatString.Add("in.", "0.00");
            m_MeasurementFormatString.Add("ft", "0.00");
            m_MeasurementFormatString.Add("yard", "0.00");
        }

        #region Methodes
        /// <summary>
        /// Builds a fresh viewport from the parameters on each call and passes it to the protected
        /// overload.
        /// </summary>
        public System.Collections.Generic.IEnumerable<IFemPrintGraphic> GetGraphics(HitPosition position, IHitSelection selection, IViewportConstructionParameter viewportParameters)
        {
            return GetGraphics(position, selection, CreateViewport(viewportParameters));
        }

        /// <summary>
        /// Copies the fax, black-and-white and font settings into the viewport and sets a margin of
        /// 1 on both axes.
        /// </summary>
        public vp_Viewport CreateViewport(IViewportConstructionParameter parameters)
        {
            vp_Viewport viewport = new vp_Viewport()
            {
                OptimizedForFax = parameters.OptimizedForFax,
                ColorBlackWhite = parameters.ColorBlackWhite,
                Font = parameters.Font
            };
            viewport.SetMargin(1f, 1f);
            return viewport;
        }
        #endregion

        #region Protected Methodes
        /// <summary>
        /// Reads the shared FemBearingList instance and keeps the Length and Moment bearing types
        /// for the X diagrams.
        /// </summary>
        protected virtual IEnumerable<IFeBearing> GetFeBearingsX(HitPosition position)
        {
            return FemBearingList.GetInstance().Bearing.Where(b =>
           b.TYP == FemBearing.eTypeLager.Length || b.TYP == FemBearing.eTypeLager.Moment).Convert();
        }

        /// <summary>
        /// Keeps the Pressure and Twisting bearing types for the Y direction.
        /// </summary>
        protected virtual IEnumerable<IFeBearing> GetFeBearingsY(HitPosition position)
        {
            return FemBearingList.GetInstance().Bearing.Where(b =>
          b.TYP == FemBearing.eTypeLager.Pressure || b.TYP == FemBearing.eTypeLager.Twisting).Convert();
        }

        /// <summary>
        /// Enumerable.Union removes duplicates by equality, so a graphic that appears in both the X
        /// and Y results is returned once, with the X graphics first.
        /// </summary>
        protected virtual IEnumerable<IFemPrintGraphic> GetGraphics(HitPosition position, IHitSelection selection, vp_Viewport viewport)
        {
            return GetXGraphics(position, selection, viewport).Union(GetYGraphics(position, selection, viewport));
        }

        protected virtual IEnumerable<IFemPrintGraphic> GetXGraphics(HitPosition position, IHitSelection selection, vp_Viewport viewport)
        {
            // Without laying sections there is nothing to draw, so no graphics are returned.
            if (selection?.LayingSelectionList == null)
                return Enumerable.Empty<IFemPrintGraphic>();

            List<IFeBearing> feBearings = GetFeBearingsX(position).ToList();
            // The direction comparison is lower-cased, so both "X" and "x" sections are selected.
            IEnumerable<ILayingSection> layingSelections = selection?.LayingSelectionList == null ? new List<ILayingSection>() : selection.LayingSelectionList.Where(ls => ls.Direction.ToLower() == "x");
            MeasurementSettings measurementSettings = new MeasurementSettings();
            SetUnits(measurementSettings);
            // Called on the same feBearings list that ForceGenerator.Generate reads a few lines
            // later, using the X offset and diagram width of the position.
            CommonCompressor.CompressorX.CompressFeBearingNode(feBearings, GetFeBearingXOffset(position), GetDiagramWidthX(position));
            double diagramWidth = GetDiagramWidthX(position).get_Value(measurementSettings.LinearUnit);

            // The force labels take their format from the line-moment unit, and the lengths from
            // the linear display unit.
            ForceGenerator forceGenerator = new ForceGenerator
            {
                Units = measurementSettings,
                LinearFormat = GetFormat(measurementSettings.LinearDisplayUnit),
                ForceFormat = GetFormat(measurementSettings.LineMomentUnit)
            };
            List<IEnumerable<IFemGraphicForce>> vForces;
            List<IEnumerable<IFemGraphicForce>> mForces;
            // Force points are shifted by the bearing X offset converted to metres, while
            // capacities below use the unshifted p.X.
            forceGenerator.Generate(position, feBearings, p => p.X + (float)GetFeBearingXOffset(position).get_Value(Linear.m), out vForces, out mForces);

            CapacityGenerator capacityGenerator = new CapacityGenerator(new SumElementLegendPositionProvider(selection.PosElementList))
            {
                Units = measurementSettings
            };
            List<IElementCapacity> vCapacities;
            List<IElementCapacity> mCapacities;
            List<IElementLegend> vLegends;
            List<IElementLegend> mLegends;

            capacityGenerator.Generate(position, layingSelections, p => p.X, out vCapacities, out mCapacities, out vLegends, out mLegends);

            List<IFemPrintGraphic> femPrintGraphics = new List<IFemPrintGraphic>();
            string vHeader, mHeader;
            HeaderGenerator headerGenerator = new HeaderGenerator();
            headerGenerator.Generate(vForces, mForces, measurementSettings, out vHeader, out mHeader);

            // One scale is computed from both the v and m data, so the two graphics share the same
            // vertical scale.
            double heightScale = GetHeightScale(vForces, mForces, vCapacities, mCapacities);
            // A hint is added to each of the two graphics when any X section mixes FK or HT
            // elements with other element types.
            bool hasMixedFkLayingSections = layingSelections.Any(IsMixedFkLayingSection);
            bool hasMixedHTLayingSections = layingSelections.Any(IsMixedHTLayingSection);
            // The v graphic is added first, so Last() in the following checks refers to it; the m
            // graphic follows the same pattern.
            femPrintGraphics.Add(new FemPrintGraphic(viewport)
            {
                HeightScale = heightScale,
                DiagramWidth = diagramWidth,
                Forces = vForces,
                Capacities = vCapacities,
                Legend = vLegends,
                Header = vHeader,
            });
            if (hasMixedFkLayingSections)
                AddFKElementsHint(femPrintGraphics.Last());
            if (hasMixedHTLayingSections)
                AddHTElementsHint(femPrintGraphics.Last());

            femPrintGraphics.Add(new FemPrintGraphic(viewport)
            {
                HeightScale = heightScale,
                DiagramWidth = diagramWidth,
                Forces = mForces,
                Capacities = mCapacities,
                Legend = mLegends,
                Header = mHeader,
            });
            if (hasMixedFkLayingSections)
                AddFKElementsHint(femPrintGraphics.Last());
            if (hasMixedHTLayingSections)
                AddHTElementsHint(femPrintGraphics.Last());
            return femPrintGraphics;
        }

        /// <summary>
        /// The base class has no Y diagrams; a subclass that needs them overrides this method.
        /// </summary>
        protected virtual IEnumerable<IFemPrintGraphic> GetYGraphics(HitPosition position, IHitSelection selection, vp_Viewport viewport)
        {
            return Enumerable.Empty<IFemPrintGraphic>();
        }

        protected virtual Linear GetDiagramWidthX(HitPosition position)
        {
            // The width is the slab geometry component read in millimetres.
            return Linear.Create(position.Geometry.GetComponentObject<Case2SlabGeometrie>()[Linear.mm], Linear.mm);
        }

        protected virtual Linear GetDiagramWidthY(HitPosition position)
        {
            return Linear.Create();
        }

        protected virtual Linear GetFeBearingXOffset(HitPosition position)
        {
            return Linear.Create();
        }

        protected virtual Linear GetFeBearingYOffset(HitPosition position)
        {
            return Linear.Create();
        }

        /// <summary>
        /// Returns 1 when there are no v capacities. Otherwise it takes the largest absolute
        /// maximum, minimum or span over the v and m forces and capacities. The target height is
        /// 2/3 of the span of the v force offsets, or 150 when that span is not positive, and it is
        /// divided by that largest value. Example: offsets from 0 to 3000 give 2000, and a largest
        /// value of 40 gives a scale of 50.
        /// </summary>
        protected double GetHeightScale(List<IEnumerable<IFemGraphicForce>> vForces, List<IEnumerable<IFemGraphicForce>> mForces, List<IElementCapacity> vCapacities, List<IElementCapacity> mCapacities)
        {
            if (vCapacities == null || vCapacities.Count == 0)
                return 1;

            double minMaxValues = new List<double>()
            {
                Math.Abs( vForces.Max(n=>n.Max(m=>m.Max))),
                Math.Abs(vForces.Min(n=>n.Min(m=>m.Min))),
                Math.Abs(vForces.Max(n => n.Max(m => m.Max)) - vForces.Min(n => n.Min(m => m.Min))),
                Math.Abs(mForces.Max(n=>n.Max(m=>m.Max))),
                Math.Abs(mForces.Min(n=>n.Min(m=>m.Min))),
                Math.Abs(mForces.Max(n => n.Max(m => m.Max)) - mForces.Min(n => n.Min(m => m.Min))),
                Math.Abs(vCapacities.Max(n=>n.Max)),
                Math.Abs(vCapacities.Min(n=>n.Min)),
                Math.Abs(vCapacities.Max(n => n.Max) - vCapacities.Min(n => n.Min)),
                Math.Abs(mCapacities.Max(n=>n.Max)),
                Math.Abs(mCapacities.Min(n=>n.Min)),
                Math.Abs(mCapacities.Max(n => n.Max) - mCapacities.Min(n => n.Min))
            }.Max();
            double offsetRange = vForces.Max(n => n.Max(m => m.Offset)) - vForces.Min(n => n.Min(m => m.Offset));
            // All entries are absolute values, so this only rejects NaN.
            if (!(minMaxValues >= 0))
                return 1;
            return (offsetRange > 0 ? 2.0 / 3.0 * offsetRange : 150.0) / minMaxValues;
        }

        protected void SetUnits(MeasurementSettings units)
        {
            // The service is requested under IMeasureUnitService and cast to the HIT-specific
            // interface to read the slab units.
            HIT.Project.IHitMeasurementService measureUnitService = m_ServiceContainer.GetService(typeof(SellaVia.Common.IMeasureUnitService)) as HIT.Project.IHitMeasurementService;
            units.LinearDisplayUnit = measureUnitService.SlabLinearUnit;
            units.LineloadUnit = measureUnitService.LineloadUnit;
            units.LineMomentUnit = measureUnitService.LineMomentUnit;
        }

        /// <summary>
        /// Example: "cm" gives "0.#", while a symbol not in the table, such as "kN/m", gives
        /// "0.00".
        /// </summary>
        protected string GetFormat(MeasurementUnit unit)
        {
            if (m_MeasurementFormatString.ContainsKey(unit.Symbol))
                return m_MeasurementFormatString[unit.Symbol];
            return "0.00";
        }

        /// <summary>
        /// A section is mixed only when it has at least one FK element and at least one other
        /// element: [FK, FK] gives false, [FK, other] gives true.
        /// </summary>
        protected bool IsMixedFkLayingSection(ILayingSection section)
        {
            if (section.ElementList.Any(e => e.Element.MainType == "FK"))
                return section.ElementList.Any(e => e.Element.MainType != "FK");
            return false;
        }

        /// <summary>
        /// Uses the same rule as the FK check, applied to HT elements.
        /// </summary>
        protected bool IsMixedHTLayingSection(ILayingSection section)
        {
            if (section.ElementList.Any(e => e.Element.MainType == "HT"))
                return section.ElementList.Any(e => e.Element.MainType != "HT");
            return false;
        }

        /// <summary>
        /// Appends the localized redistribution note to the graphic's hint list.
        /// </summary>
        protected void AddFKElementsHint(IFemPrintGraphic femPrintGraphic)
        {
            femPrintGraphic.Hints.Add(Properties.Resources.ForcesAtTheAreaOfTheFillersAreRedistributedToAdjacentHITElementsByLoadIncreasingFactors);
        }

        protected void AddHTElementsHint(IFemPrintGraphic femPrintGraphic)
        {
            femPrintGraphic.Hints.Add(Properties.Resources.ForcesAtTheAreaOfTheHTElementsAreRedistributedToAdjacentHITElementsByLoadIncreasingFactors1); 
        }
        #endregion

    }
}
