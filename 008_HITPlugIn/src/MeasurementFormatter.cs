using System;
using System.Collections.Generic;
using SellaVia.Measurement;

namespace HIT.PlugIn {
	/// <summary>
	/// Formatter for formatting measurement classes.
	/// </summary>
	public class MeasurementFormatter {
		/// <summary>
		/// Gets or sets the unit format dictionary.
		/// </summary>
		/// <value>
		/// The unit format dictionary.
		/// </value>
		public Dictionary<string, string> UnitFormatDictionary { get; set; }

		/// <summary>
		/// Gets or sets the fallback format.
		/// </summary>
		/// <value>
		/// The fallback format.
		/// </value>
		public string FallbackFormat { get; set; }

		/// <summary>
		/// Gets or sets a value indicating whether to show the unit.
		/// </summary>
		/// <value>
		///   <c>true</c> if [show unit]; otherwise, <c>false</c>.
		/// </value>
		public bool ShowUnit { get; set; }

		/// <summary>
		/// Gets the formatter.
		/// This method allows to access the <see cref="MeasurementFormatter"/> via
		/// a type constraint.
		/// </summary>
		public static MeasurementFormatter GetFormatter<T>() where T : MeasurementBase, IMeasureable, new() {
			// Only Linear, or types derived from it, map to a formatter; all others return null.
			if(typeof(Linear).IsAssignableFrom(typeof(T))) {
				return DefaultFormatter;
			}

			return null;
		}

		#region default

		internal static readonly MeasurementFormatter DefaultFormatter;

		static MeasurementFormatter() {
			DefaultFormatter = new MeasurementFormatter();
			// Units missing from the dictionary fall back to "N2", for example 1234.5 shows as
			// "1,234.50" under an English culture.
			DefaultFormatter.FallbackFormat = "N2";
			DefaultFormatter.UnitFormatDictionary =
				new Dictionary<string, string> {
					{ Linear.m.Name, "0.0##" },
					{ Linear.cm.Name, "0.#" },
					{ Linear.mm.Name, "0" },
					{ Linear.Inch.Name, "0.000" }
				};

			// Values are shown without a unit symbol; the view models show the symbol separately
			// through HeaderUnit.
			DefaultFormatter.ShowUnit = false;
		}
		#endregion

		/// <summary>
		/// Gibt einen formatierte Wert anhand der gespeicherten Maßeinheit und der ausgewählten Maßeinheit zurück.
		/// </summary>
		/// <param name="value">Wert des Maßes.</param>
		/// <param name="unit">Ausgewählte Maßeinheit.</param>
		/// <returns>Formatierter Wert des Maßes in der gewünschten Maßeinheit.</returns>
		public virtual string Format<T>(MeasurementBase<T, MeasurementUnit<T>> value, MeasurementUnit<T> unit)
			where T : MeasurementBase, IMeasureable, new() {
			MeasurementExtensions.ThrowIfNull(() => value);
			MeasurementExtensions.ThrowIfNull(() => unit);

			string retVal = String.Empty;
			// look up special format, fall back to default format
			if(UnitFormatDictionary.ContainsKey(unit.Name)) {
				// ToString uses the current culture, so the decimal separator follows the user's
				// locale.
				retVal = value.GetValue(unit).ToString(UnitFormatDictionary[unit.Name]);
			} else {
				retVal = value.GetValue(unit).ToString(FallbackFormat);
			}
			// show unit symbol
			if(ShowUnit) {
				return String.Format("{0} {1}", retVal, unit.Symbol);
			}

			return retVal;
		}

		/// <summary>
		/// Gibt einen formatierte Wert anhand der gespeicherten Maßeinheit und der ausgewählten Maßeinheit zurück.
		/// </summary>
		/// <param name="value">Wert des Maßes.</param>
		/// <param name="unit">Ausgewählte Maßeinheit.</param>
		/// <returns>Formatierter Wert des Maßes in der gewünschten Maßeinheit.</returns>
		public virtual string Format(IMeasureable value, MeasurementUnit unit) {
			MeasurementExtensions.ThrowIfNull(() => value);
			MeasurementExtensions.ThrowIfNull(() => unit);

			string retVal = String.Empty;
			// look up special format, fall back to default format
			if(UnitFormatDictionary.ContainsKey(unit.Name)) {
				retVal = value.GetValue(unit.Symbol).ToString(UnitFormatDictionary[unit.Name]);
			} else {
				retVal = value.GetValue(unit.Symbol).ToString(FallbackFormat);
			}
			// show unit symbol
			if(ShowUnit) {
				// Unlike the generic overload, this appends the unit object itself, so the text
				// comes from the unit's ToString rather than from Symbol.
				return String.Format("{0} {1}", retVal, unit);
			}

			return retVal;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="MeasurementFormatter" /> class.
		/// </summary>
		protected MeasurementFormatter() {
			UnitFormatDictionary = new Dictionary<string, string>();
			FallbackFormat = "N2";
		}
	}
}
