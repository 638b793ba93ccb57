/*
 * Builds one visual for each selectable element in every laying section of the hit selection
 * service. It gathers their meshes under a single model group attached to this element's Model,
 * and answers hit tests and tooltips for them. Each Refresh rebuilds the whole list from scratch
 * and logs any exception instead of rethrowing it. TestHit stores the index of the first matching
 * visual, and GetToolTipInfo reads that index, so a tooltip depends on an earlier successful hit
 * test.
 */
namespace HIT.Graphics3D
{
    using SellaVia.Common;
    using SellaVia.Log;
    using SellaVia.Math;
    using SellaVia.Services;
    using HIT.Contract;
    using HIT.Project;
    using HIT.Services;
    using System;
    using System.Collections.Generic;
    using System.Windows.Media.Media3D;

    internal class VisualHITElementList: VisualElementBase
    {
        #region Fields
        IHitSelection _hitSelection;
        List<VisualHITElement> _hitElements;
        /// <summary>
        /// Created and attached to Model once, in the constructor; SetHitElements only swaps its
        /// children, so Model keeps the same child across refreshes.
        /// </summary>
        Model3DGroup _hitElementsGeometry = new Model3DGroup();
        /// <summary>
        /// -1 means no element has been hit yet; GetToolTipInfo returns null in that state.
        /// </summary>
        int _selectedHitElement = -1;
        #endregion Fields

        #region Constructors
        public VisualHITElementList()
        {
            _hitSelection = ApplicationServices.getSingletonService<IHitSelection>();
            _hitElements = new List<VisualHITElement>();

            Model.Children.Add(_hitElementsGeometry);
        }
        #endregion Constructors

        #region Methods
        public override void Refresh()
        {
            try
            {
                SetHitElements();
            }
            catch (Exception ex)
            {
                IDataElementService dataElementService = ApplicationServices.getSingletonService<IDataElementService>();
                IViewController _viewControl = ApplicationServices.getSingletonService<IViewController>();

                // The log entry carries the root's data XML for the current view model, cast to
                // HitPosition, alongside the exception.
                LogWriter.Write(ELogType.Error, ex, dataElementService.Root.GetDataXML((HitPosition)_viewControl.Model));
            }
        }

        /// <summary>
        /// Both indices are ignored; this overload rebuilds every element exactly like the
        /// parameterless Refresh.
        /// </summary>
        public void Refresh(int layingSectionIndex, int elementIndex)
        {
            try
            {
                SetHitElements();
            }
            catch (Exception ex)
            {
                IDataElementService dataElementService = ApplicationServices.getSingletonService<IDataElementService>();
                IViewController _viewControl = ApplicationServices.getSingletonService<IViewController>();

                LogWriter.Write(ELogType.Error, ex, dataElementService.Root.GetDataXML((HitPosition)_viewControl.Model));
            }
        }
        #endregion Methods

        #region Methods
        void SetHitElements()
        {
            _hitElements.Clear();
            
            if(_hitSelection != null && _hitSelection.LayingSelectionList != null)
            {
                foreach(ILayingSection layingSection in _hitSelection.LayingSelectionList)
                {
                    foreach(ISelectableHitElement hitElement in layingSection.ElementList)
                    {
                        // Indices come from IndexOf, so a section or element that appears twice in
                        // its list gets the index of its first occurrence.
                        VisualHITElement visualHITElement = new VisualHITElement(_hitSelection.LayingSelectionList.IndexOf(layingSection), 
                                                                                 layingSection.ElementList.IndexOf(hitElement),
                                                                                 0);
                        _hitElements.Add(visualHITElement);
                    }
                }
            }

            // Runs even when the selection or its list is null; the list is then empty and all
            // geometry is removed.
            _hitElementsGeometry.Children.Clear();
            foreach(VisualHITElement visualHITElement in _hitElements)
                _hitElementsGeometry.Children.Add(visualHITElement.Content);
        }
        #endregion Methods

        #region Methods
        protected internal override bool TestHit(RayMeshGeometry3DHitTestResult result)
        {
            foreach(VisualHITElement visualHITElement in _hitElements)
            {
                if(visualHITElement.TestHit(result))
                {
                    // The list is scanned in build order, so when several visuals match, the first
                    // one wins.
                    _selectedHitElement = _hitElements.IndexOf(visualHITElement);
                    return true;
                }
            }

            return false;
        }

        protected internal override ToolTipInfo GetToolTipInfo()
        {
            if(_selectedHitElement != -1)
                return _hitElements[_selectedHitElement].GetToolTipInfo();

            return null;
        }
        #endregion Methods
    }
}
