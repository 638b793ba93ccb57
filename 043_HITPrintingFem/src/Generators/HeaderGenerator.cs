/*
 * Builds the shear and moment header lines. Each line shows the label of the force with the
 * largest Max and the label of the force with the smallest Min across all force lists, followed by
 * the unit symbol.
 */
using SellaVia.FEM;
using SellaVia.Measurement;
using SellaVia.ViewGraphic;
using HIT.Contract;
using HIT.Graphic;
using System.Collections.Generic;
using System.Linq;

namespace HIT.Printing.Fem.Generators
{
    internal sealed class HeaderGenerator
    {
        public HeaderGenerator()
        {

        }

        public void Generate(List<IEnumerable<IFemGraphicForce>> vForces, List<IEnumerable<IFemGraphicForce>> mForces, IMeasurementSettings units,
            out string vHeader, out string mHeader)
        {
            // OrderBy is stable, so on ties the first force in list order supplies the text.
            // First() throws if the flattened list is empty.
            vHeader = string.Format("vEd: max = {0} {2}; min = {1} {2}",
                                    vForces.SelectMany(list => list).OrderByDescending(force => force.Max).Select(force => force.MaxText).First(),
                                    vForces.SelectMany(list => list).OrderBy(force => force.Min).Select(force => force.MinText).First(),
                                    units.LineloadUnit.Symbol);

            // Uses the line-moment unit, whereas the shear header uses the line-load unit.
            mHeader = string.Format("mEd: max = {0} {2}; min = {1} {2}",
                                    mForces.SelectMany(list => list).OrderByDescending(force => force.Max).Select(force => force.MaxText).First(),
                                    mForces.SelectMany(list => list).OrderBy(force => force.Min).Select(force => force.MinText).First(),
                                    units.LineMomentUnit.Symbol);
        }
    }
}
