/*
 * Checks that the measurement manager follows the unit service: a change of the service's main
 * linear unit shows on the manager and raises PropertyChanged named MainLinearUnit.
 */
using HIT.PlugIn;
using HIT.Project;
using HIT.Services;
using SellaVia.Common;
using SellaVia.Measurement;
using Xunit;

namespace HIT.Tests.PlugIn
{
    /// <summary>The unit service saves each choice into the process-wide settings.</summary>
    [Collection("Setting")]
    public class MeasurementManagerTests
    {
        [Fact]
        public void TheManagerFollowsTheMainLinearUnitOfTheService()
        {
            // The singleton is shared by the whole process, so the unit in use is kept here and
            // put back afterwards.
            var service = (IHitMeasurementService)ApplicationServices.getSingletonService<IMeasureUnitService>();
            var unit = service.MainLinearUnit;
            try
            {
                service.MainLinearUnit = Linear.m;
                var manager = new MeasurementManager(service);
                string changed = null;
                manager.PropertyChanged += (s, e) => changed = e.PropertyName;

                service.MainLinearUnit = Linear.cm;

                Assert.Same(Linear.cm, manager.MainLinearUnit);
                Assert.Equal("MainLinearUnit", changed);
            }
            finally
            {
                // Falls back to millimetres when no unit was set before.
                service.MainLinearUnit = unit ?? Linear.mm;
            }
        }
    }
}
