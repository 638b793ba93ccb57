using System;
using System.Linq.Expressions;
using SellaVia.Measurement;

namespace HIT.PlugIn {
	/// <summary>
	/// Extensions to ease the usage of measurement.
	/// </summary>
	public static class MeasurementExtensions {
		/// <summary>
		/// Formats the specified measurement.
		/// </summary>
		/// <param name="value">The measurement.</param>
		/// <param name="unit">The unit.</param>
		/// <param name="formatter">The formatter. Can be <c>null</c>.</param>
		public static string Format<T>(this MeasurementBase<T, MeasurementUnit<T>> value, MeasurementUnit<T> unit, MeasurementFormatter formatter = null)
			where T : MeasurementBase, IMeasureable, new() {
			if(formatter == null) {
				// Only Linear types get a formatter here; every other T yields null and the
				// ThrowIfNull below fails with "formatter".
				formatter = MeasurementFormatter.GetFormatter<T>();
			}

			ThrowIfNull(() => formatter);
			return formatter.Format(value, unit);
		}

		/// <summary>
		/// Formats the specified value.
		/// </summary>
		/// <param name="value">The value.</param>
		/// <param name="unit">The unit.</param>
		/// <param name="formatter">The formatter.</param>
		public static string Format(this IMeasureable value, MeasurementUnit unit, MeasurementFormatter formatter = null) {
			if(formatter == null) {
				// Unlike the generic overload, this one always ends up with DefaultFormatter when
				// none is passed, whatever the unit type.
				formatter = MeasurementFormatter.DefaultFormatter;
			}

			ThrowIfNull(() => formatter);
			return formatter.Format(value, unit);
		}

		/// <summary>
		/// Parses the specified value.
		/// </summary>
		/// <param name="unit">The measurement unit.</param>
		/// <param name="value">The value.</param>
		/// <exception cref="System.ArgumentException">Unbekannter Maßeinheitentyp</exception>
		public static IMeasureable Parse(this MeasurementUnit unit, string value) {
			ThrowIfNull(() => unit);

			// Dispatches on the runtime unit type; each branch passes the matching factory so the
			// result has the concrete measurement type. A new measurement type needs its own
			// branch here, or it ends in the ArgumentException.
			Type unitType = unit.GetType();
			if(typeof(MeasurementUnit<Degree>).IsAssignableFrom(unitType)) {
				return Parse(Degree.Create, (MeasurementUnit<Degree>)unit, value);
			} else if(typeof(MeasurementUnit<Inertia>).IsAssignableFrom(unitType)) {
				return Parse(Inertia.Create, (MeasurementUnit<Inertia>)unit, value);
			} else if(typeof(MeasurementUnit<Linear>).IsAssignableFrom(unitType)) {
				return Parse(Linear.Create, (MeasurementUnit<Linear>)unit, value);
			} else if(typeof(MeasurementUnit<Mass>).IsAssignableFrom(unitType)) {
				return Parse(Mass.Create, (MeasurementUnit<Mass>)unit, value);
			} else if(typeof(MeasurementUnit<Surface>).IsAssignableFrom(unitType)) {
				return Parse(Surface.Create, (MeasurementUnit<Surface>)unit, value);
			} else if(typeof(MeasurementUnit<Volume>).IsAssignableFrom(unitType)) {
				return Parse(Volume.Create, (MeasurementUnit<Volume>)unit, value);
			} else if(typeof(MeasurementUnit<Distributedload>).IsAssignableFrom(unitType)) {
				return Parse(Distributedload.Create, (MeasurementUnit<Distributedload>)unit, value);
			} else if(typeof(MeasurementUnit<Lineload>).IsAssignableFrom(unitType)) {
				return Parse(Lineload.Create, (MeasurementUnit<Lineload>)unit, value);
			} else if(typeof(MeasurementUnit<Pointload>).IsAssignableFrom(unitType)) {
				return Parse(Pointload.Create, (MeasurementUnit<Pointload>)unit, value);
			} else if(typeof(MeasurementUnit<LineMoment>).IsAssignableFrom(unitType)) {
				return Parse(LineMoment.Create, (MeasurementUnit<LineMoment>)unit, value);
			} else if(typeof(MeasurementUnit<PointMoment>).IsAssignableFrom(unitType)) {
				return Parse(PointMoment.Create, (MeasurementUnit<PointMoment>)unit, value);
			} else {
				throw new ArgumentException("Unbekannter Maßeinheitentyp");
			}
		}

		/// <summary>
		/// Parses the specified value.
		/// </summary>
		/// <param name="instanceProvider">The instance provider.</param>
		/// <param name="unit">The measurement unit.</param>
		/// <param name="value">The value.</param>
		public static T Parse<T>(Func<T> instanceProvider, MeasurementUnit<T> unit, string value) where T : MeasurementBase, IMeasureable {
			ThrowIfNull(() => unit);

			// A fresh instance is always returned, even for blank or unparsable text, so callers
			// get the factory's default value rather than null.
			T retVal = instanceProvider();
			if(!String.IsNullOrWhiteSpace(value)) {
				double d = 0;
				if(MeasurementConverter.TryParse(value, unit, out d)) {
					// Stores the number in the given unit; text that fails to parse leaves the
					// instance at its default without any error.
					retVal.SetValue(unit.Symbol, d);
				}
			}

			return retVal;
		}

		/// <summary>
		/// Throws an <see cref="ArgumentNullException"/> if the specified <paramref name="exp"/>
		/// evaluates to <c>null</c>.
		/// </summary>
		/// <param name="exp">The <see cref="Expression{TResult}"/> to evaluate.</param>
		/// <returns>The result of the evaluation.</returns>
		/// <exception cref="ArgumentNullException">Wird geworfen, falls das <paramref name="exp"/> zu <c>null</c> evaluiert.</exception>
		internal static T ThrowIfNull<T>(Expression<Func<T>> exp) {
			// Compiles the expression on every call, so this costs more than a plain null check;
			// the member name it reports comes from the same expression.
			T value = exp.Compile().Invoke();
			if(value == null) {
				throw new ArgumentNullException(LambdaHelper.GetMemberName(exp));
			}

			return value;
		}
	}
}
