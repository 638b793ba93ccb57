// Stand-in for the third-party library Hardcodet.Util.Dependencies: LambdaBinding binds the
// property named by a source expression (such as () => a.B.C) to the property named by a target
// expression through INotifyPropertyChanged. Every object along the source path that raises
// PropertyChanged is watched, so a change of C or of any link before it (B) updates the target.
// Nothing is pushed when the binding is made; a source path broken by null leaves the target.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Reflection;

namespace Hardcodet.Util.Dependencies
{
    public sealed class LambdaBinding : IDisposable
    {
        private readonly MemberPath m_source;
        private readonly MemberPath m_target;
        private readonly Func<object, object> m_forward;
        private readonly Func<object, object> m_reverse;
        private bool m_updating;

        private LambdaBinding(LambdaExpression source, LambdaExpression target, Func<object, object> forward, Func<object, object> reverse)
        {
            m_source = new MemberPath(source);
            m_target = new MemberPath(target);
            m_forward = forward;
            m_reverse = reverse;
            m_source.Changed += (s, e) => Push(m_source, m_target, m_forward);
            m_source.Observe();
            if (reverse != null)
            {
                m_target.Changed += (s, e) => Push(m_target, m_source, m_reverse);
                m_target.Observe();
            }
        }

        /// <summary>Copies the source property to the target property whenever the source changes.</summary>
        public static LambdaBinding BindOneWay<T>(Expression<Func<T>> source, Expression<Func<T>> target)
        {
            return new LambdaBinding(source, target, v => v, null);
        }

        /// <summary>Writes converter(source) to the target property whenever the source changes.</summary>
        public static LambdaBinding BindOneWay<TSource, TTarget>(Expression<Func<TSource>> source, Expression<Func<TTarget>> target, Func<TSource, TTarget> converter)
        {
            return new LambdaBinding(source, target, v => converter((TSource)v), null);
        }

        /// <summary>As BindOneWay, and writes reverseConverter(target) back to the source whenever the target changes.</summary>
        public static LambdaBinding BindTwoWay<TSource, TTarget>(Expression<Func<TSource>> source, Expression<Func<TTarget>> target,
            Func<TSource, TTarget> forwardConverter, Func<TTarget, TSource> reverseConverter)
        {
            return new LambdaBinding(source, target, v => forwardConverter((TSource)v), v => reverseConverter((TTarget)v));
        }

        // The change that one direction writes is not sent back the other way while it is written.
        private void Push(MemberPath from, MemberPath to, Func<object, object> convert)
        {
            object value;
            if (m_updating || !from.TryGetValue(out value))
            {
                return;
            }
            m_updating = true;
            try
            {
                to.SetValue(convert(value));
            }
            finally
            {
                m_updating = false;
            }
        }

        /// <summary>Stops watching the source and target.</summary>
        public void Dispose()
        {
            m_source.Unobserve();
            m_target.Unobserve();
        }

        /// <summary>A chain of field/property reads from a root object, as in () => a.B.C.</summary>
        private sealed class MemberPath
        {
            private readonly Func<object> m_root;
            private readonly MemberInfo[] m_members;
            private readonly List<KeyValuePair<INotifyPropertyChanged, PropertyChangedEventHandler>> m_observed =
                new List<KeyValuePair<INotifyPropertyChanged, PropertyChangedEventHandler>>();

            public event EventHandler Changed;

            public MemberPath(LambdaExpression lambda)
            {
                var members = new List<MemberInfo>();
                Expression ex = StripConvert(lambda.Body);
                while (ex is MemberExpression)
                {
                    var member = (MemberExpression)ex;
                    members.Insert(0, member.Member);
                    ex = member.Expression == null ? null : StripConvert(member.Expression);
                }
                m_members = members.ToArray();
                if (ex == null)
                {
                    m_root = () => null;
                }
                else if (ex is ConstantExpression)
                {
                    object root = ((ConstantExpression)ex).Value;
                    m_root = () => root;
                }
                else
                {
                    m_root = Expression.Lambda<Func<object>>(Expression.Convert(ex, typeof(object))).Compile();
                }
            }

            private static Expression StripConvert(Expression ex)
            {
                while (ex.NodeType == ExpressionType.Convert || ex.NodeType == ExpressionType.ConvertChecked)
                {
                    ex = ((UnaryExpression)ex).Operand;
                }
                return ex;
            }

            // Reads the first depth links; false where an instance link on the way is null.
            private bool TryWalk(int depth, out object value)
            {
                value = m_root();
                for (int i = 0; i < depth; i++)
                {
                    if (value == null && !IsStatic(m_members[i]))
                    {
                        return false;
                    }
                    var field = m_members[i] as FieldInfo;
                    value = field != null ? field.GetValue(value) : ((PropertyInfo)m_members[i]).GetValue(value, null);
                }
                return true;
            }

            private static bool IsStatic(MemberInfo member)
            {
                var field = member as FieldInfo;
                return field != null ? field.IsStatic : ((PropertyInfo)member).GetGetMethod(true).IsStatic;
            }

            public bool TryGetValue(out object value)
            {
                return TryWalk(m_members.Length, out value);
            }

            public void SetValue(object value)
            {
                object owner;
                if (m_members.Length == 0 || !TryWalk(m_members.Length - 1, out owner))
                {
                    return;
                }
                MemberInfo last = m_members[m_members.Length - 1];
                if (owner == null && !IsStatic(last))
                {
                    return;
                }
                var field = last as FieldInfo;
                if (field != null)
                {
                    field.SetValue(owner, value);
                }
                else
                {
                    ((PropertyInfo)last).SetValue(owner, value, null);
                }
            }

            // Watches every object on the path for the name of the link read from it; a change
            // watches the path anew (a link may now hold another object) and raises Changed.
            public void Observe()
            {
                Unobserve();
                for (int i = 0; i < m_members.Length; i++)
                {
                    object owner;
                    if (!TryWalk(i, out owner))
                    {
                        return;
                    }
                    var notifier = owner as INotifyPropertyChanged;
                    if (notifier == null)
                    {
                        continue;
                    }
                    string name = m_members[i].Name;
                    PropertyChangedEventHandler handler = (s, e) =>
                    {
                        if (string.IsNullOrEmpty(e.PropertyName) || e.PropertyName == name)
                        {
                            Observe();
                            Changed?.Invoke(this, EventArgs.Empty);
                        }
                    };
                    notifier.PropertyChanged += handler;
                    m_observed.Add(new KeyValuePair<INotifyPropertyChanged, PropertyChangedEventHandler>(notifier, handler));
                }
            }

            public void Unobserve()
            {
                foreach (var pair in m_observed)
                {
                    pair.Key.PropertyChanged -= pair.Value;
                }
                m_observed.Clear();
            }
        }
    }
}
