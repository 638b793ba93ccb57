using System;
using System.ComponentModel;
using System.Linq.Expressions;

namespace FentaVan.WPF.Controls
{
    /// <summary>Names of members read by lambdas, for change notifications and argument errors.</summary>
    public static class LambdaHelper
    {
        /// <summary>The change arguments for the property the lambda reads, e.g. <c>o => o.Name</c>.</summary>
        public static PropertyChangedEventArgs CreatePropertyChangedArgs<T>(Expression<Func<T, object>> property)
        {
            return new PropertyChangedEventArgs(GetMemberName(property));
        }

        /// <summary>The name of the member the lambda's body reads.</summary>
        public static string GetMemberName(LambdaExpression expression)
        {
            Expression body = expression.Body;
            if (body is UnaryExpression unary) body = unary.Operand;
            return ((MemberExpression)body).Member.Name;
        }
    }
}
