/*
 * Joins two predicate lambdas over the same type into one lambda, with short-circuit AND or OR, so
 * that filters can be built up step by step through chained extension calls. Each call first lets
 * GuardConcat handle null operands. It then creates one fresh parameter and uses
 * ReplaceExpressionVisitor to rewrite both bodies onto that parameter before wrapping them in the
 * combined lambda.
 */
using System;
using System.Linq.Expressions;

namespace HIT.Data.Expressions
{
    /// <summary>
    ///     An utility class to compose linq2db predicates 
    /// </summary>
    internal static class PredicateBuilder
    {
        /// <summary>
        /// Combine two predicate (expressions) with 'AndAlso'
        /// </summary>
        /// <typeparam name="T">anything</typeparam>
        /// <param name="expr1">first expression to combine</param>
        /// <param name="expr2">second expression to combine</param>
        /// <returns>combined expression</returns>
        public static Expression<Func<T, bool>> AndAlso<T>(this Expression<Func<T, bool>> expr1, Expression<Func<T, bool>> expr2)
        {
            Expression<Func<T, bool>> nullValue;
            if (GuardConcat(expr1, expr2, out nullValue))
                return nullValue;

            // Each input lambda has its own parameter object, so reusing either one would leave
            // the other body referring to a parameter the combined lambda never declares. That
            // lambda would then fail when it is compiled or translated.
            ParameterExpression param = Expression.Parameter(typeof(T));

            // Replaces each reference-equal occurrence of expr1's only parameter with param and
            // visits every other node normally.
            Expression exprBody1 = new ReplaceExpressionVisitor(expr1.Parameters[0], param).Visit(expr1.Body);
            Expression exprBody2 = new ReplaceExpressionVisitor(expr2.Parameters[0], param).Visit(expr2.Body);

            return Expression.Lambda<Func<T, bool>>(Expression.AndAlso(exprBody1, exprBody2), param);
        }

        /// <summary>
        /// Combine two predicate (expressions) with 'OrElse'
        /// </summary>
        /// <typeparam name="T">anything</typeparam>
        /// <param name="expr1">first expression to combine</param>
        /// <param name="expr2">second expression to combine</param>
        /// <returns>combined expression</returns>
        public static Expression<Func<T, bool>> OrElse<T>(this Expression<Func<T, bool>> expr1, Expression<Func<T, bool>> expr2)
        {
            Expression<Func<T, bool>> nullValue;
            if (GuardConcat(expr1, expr2, out nullValue))
                return nullValue;

            // Same rebinding as in AndAlso, so both bodies share this single parameter.
            ParameterExpression param = Expression.Parameter(typeof(T));

            Expression exprBody1 = new ReplaceExpressionVisitor(expr1.Parameters[0], param).Visit(expr1.Body);
            Expression exprBody2 = new ReplaceExpressionVisitor(expr2.Parameters[0], param).Visit(expr2.Body);

            return Expression.Lambda<Func<T, bool>>(Expression.OrElse(exprBody1, exprBody2), param);
        }

        /// <summary>
        /// Treats a null operand as absent: AndAlso(null, p) returns p itself, unchanged, and two
        /// nulls give null. It returns false, and leaves the result null, only when both predicates
        /// are present and must really be combined.
        /// </summary>
        private static bool GuardConcat<T>(Expression<Func<T, bool>> expr1, Expression<Func<T, bool>> expr2, out Expression<Func<T, bool>> concatResult)
        {
            if (expr1 == null && expr2 == null)
            {
                concatResult = null;
                return true;
            }

            if (expr1 != null && expr2 == null)
            {
                concatResult = expr1;
                return true;
            }

            if (expr1 == null && expr2 != null)
            {
                concatResult = expr2;
                return true;
            }

            concatResult = null;
            return false;
        }

        /// <inheritdoc />
        private class ReplaceExpressionVisitor  : ExpressionVisitor
        {
            private readonly Expression m_oldValue;
            private readonly Expression m_newValue;

            /// <inheritdoc />
            public ReplaceExpressionVisitor(Expression oldValue, Expression newValue)
            {
                this.m_oldValue = oldValue;
                this.m_newValue = newValue;
            }

            /// <inheritdoc />
            public override Expression Visit(Expression node)
            {
                // The check compares references, and a matching node is returned as the
                // replacement without being visited further.
                if (node == m_oldValue)
                    return m_newValue;
                return base.Visit(node);
            }
        }
    }
}
