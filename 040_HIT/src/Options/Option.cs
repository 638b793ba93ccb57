/*
 * Holds a typed option value together with a default and reports changes through PropertyChanged.
 * Assigning a different value raises "Value", and when the held value itself implements
 * INotifyPropertyChanged its own changes are forwarded as "Value.<property>". SetDefault and Clone
 * both go through the Value setter, so they follow the same notification and subscription rules.
 */
using HIT.Contract;
using System;
using System.ComponentModel;
using System.Diagnostics;

namespace HIT.Options
{
    public class Option<T> : IOption<T>, IOption, ICloneable, INotifyPropertyChanged
    {
        private T m_value;

        public event PropertyChangedEventHandler PropertyChanged;

        public Option() { }

        object IOption.Value { [DebuggerStepThrough] get { return Value; } }
        T IOption<T>.Value { [DebuggerStepThrough] get { return Value; } }
        public T Value
        {
            [DebuggerStepThrough]
            get
            {
                return m_value;
            }

            set
            {
                // object.Equals copes with null on either side, and equal values raise no event.
                if (!object.Equals(value, this.Value))
                {
                    // Unhooking the old value first keeps its later changes from still reaching
                    // this option's listeners after it has been replaced.
                    var oldValue = this.Value as INotifyPropertyChanged;
                    if (oldValue != null) oldValue.PropertyChanged -= OnValuePropertyChanged;
                    m_value = value;
                    var newValue = this.Value as INotifyPropertyChanged;
                    if (newValue != null) newValue.PropertyChanged += OnValuePropertyChanged;
                    firePropertyChangedEvent("Value");
                }
            }
        }

        internal T DefaultValue { get; set; }
        /// <summary>
        /// Assigning through the setter means listeners are only notified when the default differs
        /// from the current value.
        /// </summary>
        public void SetDefault()
        {
            this.Value = DefaultValue;
        }
        object ICloneable.Clone()
        {
            return this.Clone();
        }
        public Option<T> Clone()
        {
            // Value is assigned through the setter, so a clone holding a notifying value also
            // subscribes to it, and both options forward its changes.
            return new Option<T>() { Value = Value, DefaultValue = this.DefaultValue };
        }
        private void firePropertyChangedEvent(string propertyName)
        {
            if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
        private void OnValuePropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // For example, if the held value raises "Name", this option raises "Value.Name".
            firePropertyChangedEvent("Value." + e.PropertyName);
        }
    }
}
