/*
 * Base for filters that test typed element wrappers. The non-generic IHitFilter.Match forwards
 * only elements of type T to the abstract typed Match, so an element of any other type never
 * matches. Subclasses call fireConditionChanged when their criteria change. LinearUnit raises a
 * property change only when the new unit differs by Equals.
 */
using System;
using System.ComponentModel;
using FentaVan.WPF;
using FentaVan.WPF.Controls;
using SellaVia.Measurement;
using HIT.Data.Graphic;
using HIT.PlugIn;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters
{
    public abstract class AbstractHitFilter<T> : AbstractViewModel, IHitFilter where T : IHitElementWrapper
    {
        public abstract string DataBase { set; }

        public abstract bool IsXEnabled { get; set; }

        private MeasurementUnit<Linear> m_linearUnit;

        public MeasurementUnit<Linear> LinearUnit
        {
            get { return m_linearUnit; }
            set
            {
                if (!Equals(m_linearUnit,value))
                {
                    m_linearUnit = value;

                    firePropertyChangedEvent(m_linearUnitArgs);
                }
            }
        }

        public event EventHandler ConditionChanged;

        public AbstractHitFilter() { }

        bool IHitFilter.Match(IHitElementWrapper element)
        {
            // The is test runs before the cast, so the cast cannot throw; a null element fails the
            // test and returns false.
            return element is T && Match((T)element);
        }

        public abstract bool Match(T element);

        protected void fireConditionChanged()
        {
            var h = ConditionChanged;
            if(h != null) h(this,EventArgs.Empty);
        }

        private static readonly PropertyChangedEventArgs
            m_linearUnitArgs = LambdaHelper.CreatePropertyChangedArgs((AbstractHitFilter<T> o) => o.LinearUnit);
    }
}
