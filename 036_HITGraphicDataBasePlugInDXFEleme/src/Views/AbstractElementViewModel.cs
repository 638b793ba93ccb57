/*
 * Provides a base view model for a list of element wrappers that can be filtered, shown through a
 * multi-select view helper and previewed as a graphic. The constructor builds the
 * CollectionViewSource and wraps it in the view helper. It then sets up three one-way lambda
 * bindings, stored under the key constants. They push the helper's View into ElementsView, the
 * helper's Graphic into the graphic view model's HitElement, and LinearUnit into the current
 * filter. OnElementFilter decides which items pass. Replacing the filter, or a change in its
 * condition, refreshes ElementsView.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Windows.Controls;
using System.Windows.Data;
using FentaVan.Extensions;
using FentaVan.WPF.Controls;
using FentaVan.WPF.Controls.MultiSelect;
using SellaVia.Measurement;
using HIT.Data;
using HIT.Data.Graphic;
using HIT.Data.Conversation;
using HIT.PlugIn;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic;
using Hardcodet.Util.Dependencies;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    /// <summary>
    /// Subclasses supply the write-only DataBase and DesignCode, may override createElements, and
    /// alone can set Header, Filter and Elements.
    /// </summary>
    public abstract class AbstractElementViewModel : AbstractViewModel, IHitViewModel
    {
        private static readonly PropertyChangedEventArgs
            m_headerArgs = LambdaHelper.CreatePropertyChangedArgs<AbstractElementViewModel>(o => o.Header);

        private static readonly PropertyChangedEventArgs m_elementsArgs =
            LambdaHelper.CreatePropertyChangedArgs<AbstractElementViewModel>(o => o.Elements);

        private static readonly PropertyChangedEventArgs m_elementsViewArgs =
            LambdaHelper.CreatePropertyChangedArgs<AbstractElementViewModel>(o => o.ElementsView);

        private static readonly PropertyChangedEventArgs m_filterArgs =
            LambdaHelper.CreatePropertyChangedArgs<AbstractElementViewModel>(o => o.Filter);

        /// <summary>
        /// Keys into m_bindings; each string spells the source and target of the binding stored
        /// under it, so subclasses can find that binding again.
        /// </summary>
        protected const string ViewHelperGraphicToGraphicHitElementBindingKey =
            "m_viewHelper.Graphic->m_graphic.HitElement";

        protected const string LinearUnitToFilterLinearUnitBindingKey = "LinearUnit->Filter.LinearUnit";

        protected const string
            ViewHelperViewToElementsViewBindingKey = "ViewHelper.View->ElementsView";

        private CollectionViewSource m_elements;

        private Hit2CollectionView m_elementsView;

        private IHitFilter m_filter;

        private GraphicViewModel m_graphic;

        private MeasurementUnit<Linear> m_linearUnit;

        private readonly MultiCollectionViewSourceViewModel<IHitElementWrapper> m_viewHelper;
        /// <summary>
        /// Holds the bindings made in the constructor under the key constants; it is protected so
        /// subclasses can reach or add to them.
        /// </summary>
        protected readonly Dictionary<string, LambdaBinding> m_bindings;

        private static readonly PropertyChangedEventArgs m_graphicArgs =
            LambdaHelper.CreatePropertyChangedArgs<AbstractElementViewModel>(o => o.Graphic);

        private static readonly PropertyChangedEventArgs m_linearUnitArgs = LambdaHelper.CreatePropertyChangedArgs<HeightOffsetElementViewModel>(o => o.LinearUnit);

        private string m_header = string.Empty;

        /// <summary>
        /// Order matters here. m_bindings must exist before the Add calls, and Elements must be set
        /// before m_viewHelper is built from m_elements. createElements is virtual and runs before
        /// any subclass constructor body, so an override cannot rely on fields that constructor
        /// sets.
        /// </summary>
        public AbstractElementViewModel()
        {
            m_bindings = new Dictionary<string, LambdaBinding>();
            Elements = createElements();
            m_graphic = new GraphicViewModel();
            m_viewHelper = new MultiCollectionViewSourceViewModel<IHitElementWrapper>(m_elements);
            m_bindings.Add(ViewHelperViewToElementsViewBindingKey,
                               LambdaBinding.BindOneWay<MultiSelectCollectionView<IHitElementWrapper>>(() => ViewHelper.View,
                                                                                                       () => ElementsView));
            m_bindings.Add(ViewHelperGraphicToGraphicHitElementBindingKey,
                               LambdaBinding.BindOneWay<IHitElementWrapper>(() => m_viewHelper.Graphic, () => m_graphic.HitElement));
            m_bindings.Add(LinearUnitToFilterLinearUnitBindingKey,
                               LambdaBinding.BindOneWay<MeasurementUnit<Linear>>(() => LinearUnit,
                                                                                 () => Filter.LinearUnit));
            LinearUnit = Linear.mm;
            // Starts ElementsView as a view over an empty string list.
            ElementsView = new Hit2CollectionView(new List<string>());
        }

        /// <summary>
        /// Write-only inputs; what a value triggers is left to each subclass.
        /// </summary>
        public abstract string DataBase
        {
            set;
        }
        public abstract string DesignCode
        {
            set;
        }

        #region IHitViewModel

        public String Header
        {
            get
            {
                return m_header;
            }
            protected set
            {
                // Compared with string.Equals, so assigning the same text, or null over null,
                // raises no PropertyChanged.
                if (!string.Equals(m_header, value))
                {
                    m_header = value;
                    firePropertyChangedEvent(m_headerArgs);
                }
            }
        }

        public IHitFilter Filter
        {
            get
            {
                return m_filter;
            }
            protected set
            {
                // The old filter is unhooked before the new one is hooked, so only the current
                // filter's ConditionChanged refreshes the view.
                if (!ReferenceEquals(value, m_filter))
                {
                    if (m_filter != null)
                    {
                        m_filter.ConditionChanged -= OnFilterConditionChanged;
                    }

                    m_filter = value;

                    if (m_filter != null)
                    {
                        m_filter.ConditionChanged += OnFilterConditionChanged;
                    }

                    firePropertyChangedEvent(m_filterArgs);
                    // Refreshes at once, so the new filter applies without waiting for a condition
                    // change. Setting the filter to null makes every item pass.
                    OnFilterConditionChanged(value, EventArgs.Empty);
                }
            }
        }

        public CollectionViewSource Elements
        {
            get
            {
                return m_elements;
            }
            protected set
            {
                if (!ReferenceEquals(value, m_elements))
                {   
                    m_elements = value;
                    // OnElementFilter is attached straight to the new source, so the value must
                    // not be null. The reference check keeps the same source from being hooked
                    // twice.
                    m_elements.Filter += OnElementFilter;
                    firePropertyChangedEvent(m_elementsArgs);
                }
            }
        }

        public Hit2CollectionView ElementsView
        {
            get
            {
                return m_elementsView;
            }
            set
            {
                if (!ReferenceEquals(m_elementsView, value))
                {
                    m_elementsView = value;
                    firePropertyChangedEvent(m_elementsViewArgs);
                }
            }
        }

        public GraphicViewModel Graphic
        {
            get
            {
                return m_graphic;
            }
            set
            {
                if (!ReferenceEquals(value, m_graphic))
                {
                    m_graphic = value;
                    firePropertyChangedEvent(m_graphicArgs);
                }
            }
        }

        public MeasurementUnit<Linear> LinearUnit
        {
            get
            {
                return m_linearUnit;
            }
            set
            {
                // Uses object.Equals, so assigning a unit equal to the current one raises no
                // PropertyChanged.
                if (!Equals(m_linearUnit, value))
                {
                    m_linearUnit = value;
                    firePropertyChangedEvent(m_linearUnitArgs);
                }
            }
        }
        #endregion

        internal MultiCollectionViewSourceViewModel<IHitElementWrapper> ViewHelper
        {
            get
            {
                return m_viewHelper;
            }
        }

        /// <summary>
        /// Override to supply a different CollectionViewSource; it is called once, from the base
        /// constructor.
        /// </summary>
        protected virtual CollectionViewSource createElements()
        {
            return new CollectionViewSource();
        }

        /// <summary>
        /// Without a filter every item passes. With one, a wrapper passes only if Filter.Match
        /// accepts it, and any item of another type is rejected.
        /// </summary>
        private void OnElementFilter(object sender, FilterEventArgs e)
        {
            if (Filter != null)
            {
                if (e.Item is IHitElementWrapper)
                {
                    e.Accepted = Filter.Match((IHitElementWrapper)e.Item);
                }
                else
                {
                    e.Accepted = false;
                }
            }
            else
            {
                e.Accepted = true;
            }
        }

        private void OnFilterConditionChanged(object sender, EventArgs e)
        {
            // No refresh happens until the CollectionViewSource has created its View.
            if (m_elements.View != null)
            {
                ElementsView.Refresh();
            }
        }
    }
}
