using HIT.Contract;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace HIT.Options
{
    /// <summary>
    /// A group of options (2D view, 3D view, printing): each public property of type Option&lt;T&gt;
    /// is one option, made from the config entry "&lt;prefix&gt;.&lt;property name&gt;", the key under
    /// which OptionsService stores it in the settings section "Option".
    /// </summary>
    public abstract class OptionGroup
    {
        protected OptionGroup(OptionFactory factory, Dictionary<string, IOptionReference> options, string prefix)
        {
            var create = typeof(OptionFactory).GetMethod(nameof(OptionFactory.create));
            foreach (var property in OptionProperties)
            {
                var valueType = property.PropertyType.GetGenericArguments()[0];
                property.SetValue(this, create.MakeGenericMethod(valueType).Invoke(factory, new object[] { options, prefix + "." + property.Name }));
            }
        }

        private IEnumerable<PropertyInfo> OptionProperties
        {
            get { return GetType().GetProperties().Where(p => typeof(IOption).IsAssignableFrom(p.PropertyType)); }
        }

        /// <summary>Sets every option of the group to its default.</summary>
        public void SetDefault()
        {
            foreach (var property in OptionProperties)
                ((IOption)property.GetValue(this)).SetDefault();
        }

        /// <summary>A copy of the group holding copies of its options.</summary>
        protected T CloneOptions<T>() where T : OptionGroup
        {
            var clone = (T)MemberwiseClone();
            foreach (var property in OptionProperties)
                property.SetValue(clone, ((System.ICloneable)property.GetValue(this)).Clone());
            return clone;
        }
    }
}
