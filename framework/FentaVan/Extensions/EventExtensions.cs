using System;
using System.ComponentModel;
using System.Linq.Expressions;

namespace FentaVan.Extensions
{
    public static class EventExtensions
    {
        /// <summary>The change arguments for the property the lambda reads, e.g. <c>o => o.Name</c>.</summary>
        public static PropertyChangedEventArgs CreatePropertyChangedArgs<T>(Expression<Func<T, object>> property)
        {
            Expression body = property.Body;
            if (body is UnaryExpression unary) body = unary.Operand;
            return new PropertyChangedEventArgs(((MemberExpression)body).Member.Name);
        }
    }
}
