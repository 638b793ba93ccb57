/*
 * Case 2 factory that uses the base class's X-diagram behaviour unchanged.
 */
using System;
namespace HIT.Printing.Fem.Factories
{
    internal sealed class Case2GraphicFactory : AbstractCaseGraphicFactory
    {
        public Case2GraphicFactory(IServiceProvider serviceContainer)
            : base(serviceContainer)
        { }
    }
}
