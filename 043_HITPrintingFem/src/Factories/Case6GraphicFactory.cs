/*
 * Reuses the base factory unchanged except in X, where it keeps only the bearings whose nodes all
 * lie at or beyond the slab's L.
 */
using System.Collections.Generic;
using System.Linq;

using SellaVia.Measurement;

using HIT.Contract;
using HIT.Printing.Fem.Factories.Calc;
using HIT.Printing.Fem.Generators;
using HIT.Project;

namespace HIT.Printing.Fem.Factories {
    internal sealed class Case6GraphicFactory : AbstractCaseGraphicFactory {
        public Case6GraphicFactory(System.IServiceProvider serviceContainer) : base(serviceContainer) { }

        /// <summary>
        /// L is read in metres to match node Y. Because All is true on an empty set, bearings
        /// without nodes are kept.
        /// </summary>
        protected override IEnumerable<IFeBearing> GetFeBearingsX(HitPosition position) =>
            base.GetFeBearingsX(position)
                .Where(b => b.Nodes.All(n => n.Position.Y >=
                                             position.Geometry.GetComponentObject<Case6SlabGeometrie>().get_L(Linear.m)));
    }
}
