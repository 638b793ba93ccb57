/*
 * Keeps the icon of a result dock window in step with calculation and validation. After a
 * calculation it shows a success icon when the calculation status is OK and validation reports no
 * error, and an error icon otherwise. A cleared calculation removes the icon. Start subscribes to
 * the three events and Stop removes them; until Start is called, the icon is never updated.
 */
using System.Drawing;

using FentaVan.Extensions;

using HIT.Contract;

using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Controllers
{
    internal class ResultImageController : IController
    {
        private readonly ICalculation m_calculation;

        /// <summary>
        /// Starts as true, so no icon is shown until the first Calculated event.
        /// </summary>
        private bool m_isCalculationCleared = true;

        private readonly IValidatingController m_validation;

        private readonly DockWindow m_window;

        private readonly System.Lazy<Image> m_errorIcon;

        private readonly System.Lazy<Image> m_successIcon;
        
        /// <summary>
        /// Private constructor reached through this(). The icons are loaded from embedded resources
        /// only on first use, then reused by every later update.
        /// </summary>
        private ResultImageController()
        {
            m_errorIcon = new System.Lazy<Image>(() => { return loadImageFromStream("HIT.Windows.Docking.Images.Error.png");});

            m_successIcon = new System.Lazy<Image>(() => {  return loadImageFromStream("HIT.Windows.Docking.Images.Ok.png");});
        }

        public ResultImageController(ICalculation calculation, IValidatingController validation, DockWindow window) : this()
        {
            m_calculation = calculation.ThrowIfNull(nameof(calculation));
            m_validation = validation.ThrowIfNull(nameof(validation));
            m_window = window.ThrowIfNull(nameof(window));
        }

        public void Start()
        {
            m_calculation.Cleared += OnCleared;
            m_calculation.Calculated += OnCalculated;
            m_validation.MessageListChanged += OnMessageListChanged;
        }

        public void Stop()
        {
            m_calculation.Cleared -= OnCleared;
            m_calculation.Calculated -= OnCalculated;
            m_validation.MessageListChanged -= OnMessageListChanged;
        }

        private Image loadImageFromStream(string manifestResourceName)
        {
            return Image.FromStream(GetType().Assembly.GetManifestResourceStream(manifestResourceName));
        }

        private void OnCalculated(object sender, System.EventArgs e)
        {
            m_isCalculationCleared = false;
            setImage();
        }

        private void OnCleared(object sender, System.EventArgs e)
        {
            m_isCalculationCleared = true;
            setImage();
        }

        private void OnMessageListChanged(object sender, MessageListEventArgs e)
        {
            setImage();
        }

        private void setImage()
        {
            if (m_isCalculationCleared)
            {
                m_window.Image = null;
                return;
            }

            // For example, a calculation that is OK with validation at Error gives the error icon.
            // A calculation that is OK with validation at Warning gives the success icon, since
            // only Error counts against it.
            m_window.Image = (m_calculation.Status.OK) &&(!getIsValidationError()) ? m_successIcon.Value : m_errorIcon.Value;
        }
        private bool getIsValidationError() { return m_validation.Status == Status.Error; }
    }
}
