/*
 * Shows the visual elements of a Graphic3DManager in a trackball viewport, with a transparency
 * slider, an orthographic/perspective toggle and hover tooltips. The constructor adds every
 * element's Content to trackport, and a transparency change updates the manager and then removes
 * and re-adds those contents. Mouse-down sets _isMouseDown, which stops hover hit testing until
 * mouse-up clears it. When an options service is registered, the viewport background follows its
 * 3D background colour.
 */
using HIT.Services;
using HIT.Contract;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using Hardcodet.Util.Dependencies;

namespace HIT.Graphics3D.Controls
{
    /// <summary>
    /// Interaction logic for View3D.xaml
    /// </summary>
    public partial class View3D : UserControl
    {
        #region Methods

        public View3D()
        {
            InitializeComponent();

            ViewModeButton.Visibility = Visibility.Hidden;
            trackport.WireFrame.Color = Colors.Black;
            DataContext = new View3DViewModel();

            _graphic3DMan = new Graphic3DManager();
            foreach (VisualElementBase visualElement in _graphic3DMan.VisualElements)
            {
                trackport.Add(visualElement.Content);
            }

            trackport.SetViewPosition(_3DTools.Trackball.View.Default);
            // Runs after _graphic3DMan exists, as the transparency handler dereferences it if this
            // assignment raises a value change.
            TransparencySlider.Value = 50d;

            _toolTip = new ToolTip();
            ToolTip = _toolTip;

            IOptionsService optionService = ApplicationServices.getSingletonService<IOptionsService>();
            if (optionService != null)
            {
                // Sets the current colour at once; the binding below keeps it updated, wrapping
                // each new colour in a new SolidColorBrush.
                trackport.BackgroundColor = new SolidColorBrush(optionService.Options3D.BackgroundColorOption.Value);
                m_backgroundBinding = LambdaBinding.BindOneWay(() => optionService.Options3D.BackgroundColorOption.Value, () => trackport.BackgroundColor, color => new SolidColorBrush(color));
            }
        }

        #endregion

        #region Methods private

        private void OnTransparencyValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            // The slider value is truncated by the cast, so 49.9 becomes 49.
            _graphic3DMan.SetTransparency((int)e.NewValue);

            // All contents are removed before any is re-added, and they go back in the manager's
            // enumeration order.
            foreach (VisualElementBase visualElement in _graphic3DMan.VisualElements)
            {
                trackport.Remove(visualElement.Content);
            }

            foreach (VisualElementBase visualElement in _graphic3DMan.VisualElements)
            {
                trackport.Add(visualElement.Content);
            }
        }

        private void OnVMClicked(object sender, RoutedEventArgs e)
        {
            if (trackport.ViewMode == _3DTools.ViewMode.Orthographic)
            {
                trackport.ViewMode = _3DTools.ViewMode.Perspective;
            }
            else
            {
                trackport.ViewMode = _3DTools.ViewMode.Orthographic;
            }
        }

        void trackport_MouseMove(object sender, MouseEventArgs args)
        {
            // Hover testing is skipped while a button is held, so dragging in the viewport shows
            // no tooltips.
            if (trackport.Viewport3D != null && !args.Handled && !_isMouseDown)
            {
                Point position = args.GetPosition(trackport.Viewport3D);
                HitTestResult results = VisualTreeHelper.HitTest(trackport.Viewport3D, position);

                ToolTipInfo mouseMoveToolTip;
                // TestHit decides whether the hit belongs to a managed element and supplies the
                // tooltip content when it does.
                if (_graphic3DMan.TestHit(results, out mouseMoveToolTip))
                {
                    // The cursor is only assigned when it differs from the wanted one.
                    if (Cursor != Cursors.Hand)
                    {
                        Cursor = Cursors.Hand;
                    }
                    _toolTip.Content = mouseMoveToolTip;
                    _toolTip.IsOpen = true;
                }
                else
                {
                    if (Cursor != Cursors.Arrow)
                    {
                        Cursor = Cursors.Arrow;
                    }
                    _toolTip.IsOpen = false;
                }
            }
        }

        void trackport_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Clears hover feedback at press time, since MouseMove stops updating it until the
            // button is released.
            if (Cursor != Cursors.Arrow)
            {
                Cursor = Cursors.Arrow;
            }
            _toolTip.IsOpen = false;

            _isMouseDown = true;
        }

        void trackport_MouseUp(object sender, MouseButtonEventArgs e)
        {
            _isMouseDown = false;
        }

        #endregion

        #region Fields private

        private Graphic3DManager _graphic3DMan;
        private ToolTip _toolTip;
        /// <summary>
        /// Set by trackport_MouseDown, cleared by trackport_MouseUp and read by
        /// trackport_MouseMove.
        /// </summary>
        private bool _isMouseDown;

        /// <summary>
        /// Held in a field so the binding object stays referenced for the control's lifetime.
        /// </summary>
        private LambdaBinding m_backgroundBinding;

        #endregion
    }
}
