using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Reflection;

namespace FentaVan.Bindings
{
    public enum BindingMode
    {
        OneWay
    }

    /// <summary>
    /// Keeps a target property in step with a source property, both given as lambdas such as
    /// <c>() => Next.IsVisible</c>: when the object holding the source raises PropertyChanged for
    /// it, the converted value is written to the target.
    /// </summary>
    public sealed class Binding
    {
        private readonly Action m_update;

        internal Binding(BindingMode mode, Action update)
        {
            Mode = mode;
            m_update = update;
        }

        public BindingMode Mode { get; }

        /// <summary>Writes the current source value to the target now.</summary>
        public void ForceTargetUpdate()
        {
            m_update();
        }
    }
}

namespace FentaVan.Bindings.Storage
{
    /// <summary>The bindings of one owner, kept alive together.</summary>
    public class BindingCollection : List<Binding>
    {
        /// <summary>Binds the target to the source one way; <paramref name="updateNow"/> writes the target at once.</summary>
        public Binding AddOneWay<TSource, TTarget>(Expression<Func<TSource>> source, Expression<Func<TTarget>> target,
                                                   Func<TSource, TTarget> converter, bool updateNow)
        {
            var sourceMember = (MemberExpression)source.Body;
            var targetMember = (MemberExpression)target.Body;
            var readSource = source.Compile();
            var targetOwner = Expression.Lambda<Func<object>>(Expression.Convert(targetMember.Expression, typeof(object))).Compile();
            var targetProperty = (PropertyInfo)targetMember.Member;

            var binding = new Binding(BindingMode.OneWay, () =>
            {
                targetProperty.SetValue(targetOwner(), converter(readSource()), null);
            });

            var sourceOwner = Expression.Lambda<Func<object>>(Expression.Convert(sourceMember.Expression, typeof(object))).Compile()() as INotifyPropertyChanged;
            if (sourceOwner != null)
            {
                sourceOwner.PropertyChanged += (sender, e) =>
                {
                    if (string.IsNullOrEmpty(e.PropertyName) || e.PropertyName == sourceMember.Member.Name) binding.ForceTargetUpdate();
                };
            }

            Add(binding);
            if (updateNow) binding.ForceTargetUpdate();
            return binding;
        }
    }
}
