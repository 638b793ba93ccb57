/*
 * Checks both GetPSIValues overloads of the service that its factory creates. A data element is
 * given by prefix, type, bar counts, height and length, and an element by its height, insulating
 * width and thermal conductivity. Both give values keyed by integers such as 120 and 300.
 */
using System;
using HIT.Contract;
using HIT.Services;
using Moq;
using Xunit;

namespace HIT.Tests.PsiValues
{
    public class PsiValuesServiceTests
    {
        private static IPsiValuesService CreateService() => (IPsiValuesService)new PsiValuesServiceFactory().CreateService();

        [Fact]
        public void GetPSIValuesOfADataElementReadsItsBuiltInTable()
        {
            var element = new Mock<IHit2DataElement>();
            element.SetupGet(e => e.Prefix).Returns("HIT");
            element.SetupGet(e => e.MainType).Returns("MVX");
            element.SetupGet(e => e.Tensionbars).Returns(9);
            element.SetupGet(e => e.CompoundShearBrackets).Returns(5);
            element.SetupGet(e => e.Height).Returns(160);
            element.SetupGet(e => e.Length).Returns(1000);

            var values = CreateService().GetPSIValues(element.Object);

            Assert.Equal(0.146, values[120]);
            Assert.Equal(0.180, values[300]);
        }

        [Fact]
        public void GetPSIValuesOfAnElementEvaluatesTheCoefficientsOfItsHeightAndInsulatingWidth()
        {
            // Points the database lookup at the test output directory, where the mdb named below
            // must lie.
            ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory;
            var data = new Mock<IHit2DataElement>();
            data.SetupGet(d => d.InsulatingWidth).Returns(EInsulatingWidth.HP);
            var physics = new Mock<IBuildingPhysics>();
            physics.SetupGet(p => p.ThermalConductivity_Lamda).Returns(0.031);
            var element = new Mock<IHit2Element>();
            // h sits on the base interface, so it is set up through As<IHitElement>() on the same
            // mock.
            element.As<IHitElement>().SetupGet(e => e.h).Returns(160);
            element.SetupGet(e => e.Data).Returns(data.Object);
            element.SetupGet(e => e.BuildingPhysics).Returns(physics.Object);

            var values = CreateService().GetPSIValues(element.Object);

            // HIT - ETA (HIT2).mdb holds the coefficients of height 16 cm and HP.
            Assert.Equal(10, values.Count);
            // Compared to five decimals, since these values are evaluated from coefficients and
            // not read as fixed table entries.
            Assert.Equal(0.10884, values[120], 5);
            Assert.Equal(0.12496, values[300], 5);
        }
    }
}
