using System;
using System.ComponentModel;
using System.Linq.Expressions;

namespace HIT.PlugIn {
	/// <summary>
	/// Helper methods which utilize Lambda Expressions.
	/// </summary>
	public static class LambdaHelper {
		/// <summary>
		/// Gets the name of a struct field, property.
		/// </summary>
		/// <param name="memberSelector">The member selector.</param>
		public static string GetMemberName(LambdaExpression memberSelector) {
			// Walks down from the lambda body until a node that names a member is found;
			// conversions and invocations are unwrapped first, so "o => (object)o.Value" still
			// yields "Value".
			Expression ex = memberSelector.Body;
			for (;;) { // 'iterative evaluation'
				switch(ex.NodeType) {
					case ExpressionType.ArrayLength:
						return "Length";
					case ExpressionType.Parameter:
						return ((ParameterExpression)ex).Name;
					case ExpressionType.MemberAccess:
						return ((MemberExpression)ex).Member.Name;
					case ExpressionType.Call:
						return ((MethodCallExpression)ex).Method.Name;
					case ExpressionType.Convert:
					case ExpressionType.ConvertChecked:
						// Boxing a value-type member to object inserts a Convert node, which has
						// to be stripped before the member access becomes visible.
						ex = ((UnaryExpression)ex).Operand;
						continue;
					case ExpressionType.Invoke:
						ex = ((InvocationExpression)ex).Expression;
						continue;
				}
				// Anything else (constants, binary operators, new expressions) has no single name
				// and is rejected.
				throw new Exception("not a proper member selector");
			}
		}

		/// <summary>
		/// Gets the name of a struct field, property.
		/// </summary>
		/// <param name="expression">The member selector.</param>
		public static string GetMemberName(Expression<Func<object>> expression) {
			// The cast selects the LambdaExpression overload; without it the call would bind back
			// to this method and recurse.
			return GetMemberName((LambdaExpression)expression);
		}

		/// <summary>
		/// Creates the property changed event args.
		/// </summary>
		/// <remarks>
		/// This serves to convert a hard-coded property name string into a lambda expression
		/// to cope with possible property renames.
		/// </remarks>
		/// <typeparam name="TSource">The type of the source.</typeparam>
		/// <param name="expression">The expression.</param>
		public static PropertyChangedEventArgs CreatePropertyChangedArgs<TSource>(Expression<Func<TSource, object>> expression)
			where TSource : INotifyPropertyChanged {
			// Built once into static fields by the view models, so a renamed property still raises
			// the event with its current name.
			return new PropertyChangedEventArgs(GetMemberName(expression));
		}
	}
}
