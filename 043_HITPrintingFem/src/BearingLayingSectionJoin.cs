/*
 * Groups bearings and laying sections under one numeric key; it holds the data only, with no logic
 * or checks.
 */
using System.Collections.Generic;
using SellaVia.FEM;
using HIT.Contract;

namespace HIT.Printing.Fem
{
    internal sealed class BearingLayingSectionJoin
    {
        public BearingLayingSectionJoin()
        {
        }
        public double Key { get; set; }
        public IEnumerable<FemBearing> Bearings { get; set; }
        public IEnumerable<ILayingSection> LayingSections { get; set; }
    }
}
