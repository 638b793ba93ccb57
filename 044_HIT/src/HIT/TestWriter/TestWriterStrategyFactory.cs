/*
 * Picks the test writer that matches the position's design code and forwards GetTest to it. The
 * constructor attaches the factory to the IViewController as a view and picks a first writer.
 * ModelPropertyChanged picks again when the model or its design code changes. If no
 * IViewController exists, nothing is attached, no writer is ever chosen, and GetTest returns an
 * empty string.
 */
using System;
using System.ComponentModel;
using FentaVan.Extensions;
using SellaVia.Common;
using SellaVia.TestWriter.Contracts;
using HIT.Project;

namespace HIT.TestWriter
{
    public class TestWriterStrategyFactory : ITestWriterStrategy, IView
    {
        /// <summary>
        /// Replaced on each selection. It stays null until a known design code is seen.
        /// </summary>
        private ITestWriterStrategy currentStrategy;
        private readonly IServiceProvider m_serviceContainer;

        public TestWriterStrategyFactory(IServiceProvider serviceContainer)
        {
            m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer");
            // Selection needs the IViewController's model, so the factory is attached and a writer
            // is chosen only when a controller exists.
            var ivc = serviceContainer.GetService<IViewController>();
            if (ivc != null)
            {
                ivc.Attach(this);
                SetStrategy();
            }
        }
        #region ITestWriterStrategy Members

        public string GetTest()
        {
            // Without a matching writer, the result is an empty string rather than an exception.
            if (currentStrategy != null)
            {
               return currentStrategy.GetTest();
            }
            return string.Empty;
        }

        #endregion

        #region IView Members

        public void ModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only a model replacement or a design-code change triggers a new selection. Other
            // property changes keep the current writer.
            switch (e.PropertyName)
            {
                case "IModel":
                case "GeneralStatements.DesignCode":
                    SetStrategy();
                    break;
            }
        }

        #endregion

        /// <summary>
        /// Looks up the controller again on each call. The model must be a HitPosition, or the
        /// as-cast is null and reading GeneralStatements throws.
        /// </summary>
        private void SetStrategy()
        {
            var iViewController = m_serviceContainer.GetService<IViewController>();
            var position = iViewController.Model as HitPosition;
            var designCode = position.GeneralStatements.DesignCode;
            // The match is exact and case-sensitive, and there is no default branch. An unknown
            // code leaves the previous writer in place, or null on the first call. For example,
            // "CZ HIT2" yields TestWriterHIT2_CZStrategy, while "cz hit2" changes nothing.
            switch (designCode)
            {
                case "DIN 1045-1 (2006)":
                    currentStrategy = new TestWriter2006_DIN_1045_1Strategy(m_serviceContainer);
                    break;
                case "DIN 1045-1 HIT2":
                    currentStrategy = new TestWriterHIT2_DIN_1045_1Strategy(m_serviceContainer);
                    break;
                case "NL":
                    currentStrategy = new TestWriterNLStrategy(m_serviceContainer);
                    break;
                case "PL":
                    currentStrategy = new TestWriterPLStrategy(m_serviceContainer);
                    break;
                case "CZ":
                    currentStrategy = new TestWriterCZStrategy(m_serviceContainer);
                    break;
                case "ÖNorm01":
                    currentStrategy = new TestWriterÖNorm_01Strategy(m_serviceContainer);
                    break;
                case "SIA 262":
                    currentStrategy = new TestWriterSIA_262Strategy(m_serviceContainer);
                    break;
                case "SIA 262 HIT2":
                    currentStrategy = new TestWriterHIT2_SIA_262Strategy(m_serviceContainer);
                    break;
                case "BS":
                    currentStrategy = new TestWriterBSStrategy(m_serviceContainer);
                    break;
                case "SWE":
                    currentStrategy = new TestWriterSWEStrategy(m_serviceContainer);
                    break;
                case "BEL":
                    currentStrategy = new TestWriterBELStrategy(m_serviceContainer);
                    break;
                case "BEL HIT2":
                    currentStrategy = new TestWriterHIT2_BELStrategy(m_serviceContainer);
                    break;
                case "BS HIT2":
                    currentStrategy = new TestWriterHIT2_BSStrategy(m_serviceContainer);
                    break;
                case "CZ HIT2":
                    currentStrategy = new TestWriterHIT2_CZStrategy(m_serviceContainer);
                    break;
                // "CZ EC2 HIT2" and "EC2 CZ HIT2" are distinct codes mapped to different writers.
                // Only the first one inherits the CZ HIT2 safety-factor output.
                case "CZ EC2 HIT2":
                    currentStrategy = new TestWriterHIT2_CZ_EC2Strategy(m_serviceContainer);
                    break;
                case "EC2 CZ HIT2":
                    currentStrategy = new TestWriterHIT2_EC2_CZStrategy(m_serviceContainer);
                    break;
                case "SWE HIT2":
                    currentStrategy = new TestWriterHIT2_SWEStrategy(m_serviceContainer);
                    break;
                case "SWE EC2 HIT2":
                    currentStrategy = new TestWriterHIT2_SWE_EC2Strategy(m_serviceContainer);
                    break;
                case "PL HIT2":
                    currentStrategy = new TestWriterHIT2_PLStrategy(m_serviceContainer);
                    break;
                case "NL HIT2":
                    currentStrategy = new TestWriterHIT2_NLStrategy(m_serviceContainer);
                    break;
                case "A HIT2":
                    currentStrategy = new TestWriterHIT2_AStrategy(m_serviceContainer);
                    break;
                case "ETA HIT2":
                    currentStrategy = new TestWriterHIT2_ETAStrategy(m_serviceContainer);
                    break;
                case "US HIT2":
                    currentStrategy = new TestWriterHIT2_USStrategy(m_serviceContainer);
                    break;
            }
        }
    }
}
