/*
 * Shows an icon on a dock window that mirrors the validation status. Each time the message list
 * changes, the status picks an error, success, warning or info icon. Start and Stop add and remove
 * the only event subscription, and the icon is not set until the first change after Start.
 */
using System;
using System.Drawing;
using HIT.Contract;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Controllers
{
    internal sealed class ValidationImageController : IController
    {
        private readonly IValidatingController m_controller;

        private readonly DockWindow m_window;

        private readonly Lazy<Image> m_errorIcon;

        private readonly Lazy<Image> m_warningIcon;

        private readonly Lazy<Image> m_successIcon;

        private readonly Lazy<Image> m_infoIcon;

        /// <summary>
        /// The icons are built lazily, so each embedded image is read only when its status first
        /// appears, and is then reused.
        /// </summary>
        private ValidationImageController()
        {
            m_errorIcon = new Lazy<Image>(() => { return loadImageFromStream("HIT.Windows.Docking.Images.Error.png"); });

            m_warningIcon = new Lazy<Image>(() => { return loadImageFromStream("HIT.Windows.Docking.Images.Warning.png"); });

            m_successIcon = new Lazy<Image>(() => { return loadImageFromStream("HIT.Windows.Docking.Images.Ok.png"); });

            m_infoIcon = new Lazy<Image>(() => { return loadImageFromStream("HIT.Windows.Docking.Images.Info.png"); });
        }

        public ValidationImageController(IValidatingController controller, DockWindow window) : this()
        {
            if (controller == null) { throw new ArgumentNullException(nameof(controller)); }
            if (window == null) { throw new ArgumentNullException(nameof(window)); }

            m_controller = controller;
            m_window = window;
        }

        public void Start()
        {
            m_controller.MessageListChanged += OnValidationMessageListChanged;
        }

        public void Stop()
        {
            m_controller.MessageListChanged -= OnValidationMessageListChanged;
        }

        private Image loadImageFromStream(string manifestResourceName)
        {
            // A missing resource makes this throw; because loading is lazy, the error appears only
            // when that icon is first needed.
            return Image.FromStream(GetType().Assembly.GetManifestResourceStream(manifestResourceName));
        }

        /// <summary>
        /// A status outside the four listed cases leaves the current image unchanged.
        /// </summary>
        private void OnValidationMessageListChanged(object sender, MessageListEventArgs e)
        {
            switch (m_controller.Status)
            {
                case Status.Error:
                    m_window.Image = m_errorIcon.Value;
                    break;
                case Status.OK:
                    m_window.Image = m_successIcon.Value;
                    break;
                case Status.Warning:
                    m_window.Image = m_warningIcon.Value;
                    break;
                case Status.Information:
                    m_window.Image = m_infoIcon.Value;
                    break;
          }
        }
    }
}
