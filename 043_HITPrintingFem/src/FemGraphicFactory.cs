/*
 * Builds the FEM print graphics for a position. It picks a case-specific factory from the
 * position's geometry case string and hands the selection and viewport parameters to it, together
 * with the service provider given at construction. Viewport parameters are built separately, from
 * print options or from raw flags, and passed in by the caller.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using SellaVia.FEM;
using HIT.Contract;
using HIT.Printing.Fem.Factories;
using HIT.Project;

namespace HIT.Printing.Fem
{
    public class FemGraphicFactory
    {
        private readonly FiniteElemente m_femProvider = FiniteElemente.GetInstance();
        private readonly FemBearingList m_femBearingList = FemBearingList.GetInstance();
        private IServiceProvider m_ServiceContainer;
        public FemGraphicFactory(IServiceProvider serviceContainer)
        {
            m_ServiceContainer = serviceContainer;
        }
        /// <summary>
        /// Both overloads return a new parameter object on each call, and the font is stored by
        /// reference.
        /// </summary>
        public IViewportConstructionParameter CreateViewportParameters(IResultPrintOption options, Font font) => new ViewportConstructionParameter
        {
            ColorBlackWhite = options.ColorBlackWhite,
            OptimizedForFax = options.OptimizedForFax,
            Font = font,
        };
        public IViewportConstructionParameter CreateViewportParameters(bool colorBlackWhite,
            bool optimizedForFax, Font font) => new ViewportConstructionParameter
            {
                ColorBlackWhite = colorBlackWhite,
                OptimizedForFax = optimizedForFax,
                Font = font,
            };

        public IEnumerable<IFemPrintGraphic> CreateGraphics(HitPosition position,
            IHitSelection selection, IViewportConstructionParameter viewportParameters)
        {
            // An unknown case yields an empty sequence rather than null, so callers can enumerate
            // the result directly.
            var cFactory = this.GetCaseGraphicFactory(position) ;
            if (cFactory is not null)
                return cFactory.GetGraphics(position, selection, viewportParameters);
            return Enumerable.Empty<IFemPrintGraphic>();
        }
        private ICaseGraphicFactory GetCaseGraphicFactory(HitPosition position)
        {
            // Matching is exact and case-sensitive, so e.g. "case2" or "Case1" falls to default;
            // each call creates a new factory.
            switch (position.Geometry.GeometryCase)
            {
                case "Case2":
                    return new Case2GraphicFactory(m_ServiceContainer);
                case "Case3":
                    return new Case3GraphicFactory(m_ServiceContainer);
                case "Case4":
                    return new Case4GraphicFactory(m_ServiceContainer);
                case "Case5":
                    return new Case5GraphicFactory(m_ServiceContainer);
                case "Case6":
                    return new Case6GraphicFactory(m_ServiceContainer);
                default:
                    return null;
            }
        }

    }
}
