/*
 * Exposes the generated test text and raises WriteTest after each calculation. Once the container
 * has loaded, OnContainerLoadFinished creates a TestWriterStrategyFactory, which picks the writer,
 * and subscribes to ICalculation.Calculated. GetTest then delegates to that factory.
 */
using System;
using FentaVan.Extensions;
using SellaVia.Common;
using SellaVia.Services;
using SellaVia.TestWriter.Contracts;
using HIT.Contract;
using HIT.Project;

namespace HIT.TestWriter
{
    public class TestWriterService : ITestWriterService, IDelayLoadService
    {
        private ICalculation calculation;
        private ITestWriterStrategy TestWriterStrategy;
        public event EventHandler WriteTest;

        #region ITestWriterService Members

        /// <summary>
        /// Valid only after OnContainerLoadFinished. Before that, TestWriterStrategy is null and
        /// this call throws.
        /// </summary>
        public string GetTest()
        {
            return TestWriterStrategy.GetTest();
        }

        #endregion

        #region IDelayLoadService Members

        public void OnContainerLoadFinished(IServiceProvider container)
        {
            TestWriterStrategy = new TestWriterStrategyFactory(container);
            calculation = container.GetService<ICalculation>();
            // Without an ICalculation, WriteTest is never raised, but GetTest still works.
            if (calculation != null)
            {
                calculation.Calculated+=calculation_Calculated;
            }
        }

        private void calculation_Calculated(object sender, EventArgs e)
        {
            OnWriteTest();
        }

    	#endregion

        /// <summary>
        /// Raises WriteTest with no data, so listeners must call GetTest to get the text.
        /// </summary>
        protected void OnWriteTest()
        {
            if (WriteTest != null)
                WriteTest(this, EventArgs.Empty);
        }

        #region IService Members

        /// <summary>
        /// Returns the runtime type name, so a subclass reports its own name.
        /// </summary>
        public string Name
        {
            get { return GetType().Name; }
        }

        #endregion
    }
}
