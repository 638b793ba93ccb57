using System;

namespace HIT.PlugIn.ViewModel {
	/// <summary>
	/// View model offering a text and value property for universal operating.
	/// </summary>
	public class TextViewModel<T> : TextViewModel {
		/// <summary>
		/// Gets or sets the value which is displayed in the base <see cref="TextViewModel.Text" /> property.
		/// </summary>
		/// <value>
		/// The value.
		/// </value>
		public new T Value {
			// Throws InvalidCastException when the base Value holds an object that is not a T; a
			// null base Value with a value-type T also throws.
			get { return (T)base.Value; }
			protected set { base.Value = value; }
		}

		private readonly Func<string, T> m_converter;

		/// <summary>
		/// Initializes a new instance of the <see cref="TextViewModel{T}"/> class.
		/// </summary>
		/// <param name="converter">The converter which converts <see cref="TextViewModel.Text"/> to <see cref="Value"/>.</param>
		public TextViewModel(Func<string, T> converter) {
			if(converter == null) {
				throw new ArgumentNullException("converter");
			}

			m_converter = converter;
		}

		/// <summary>
		/// Converts the text to a object which should be stored within the <see cref="Value"/> property.
		/// </summary>
		/// <param name="text">The text. Must not be <c>null</c> or <see cref="string.Empty"/>.</param>
		/// <returns>Converted value (object based). This value can be <c>null</c>.</returns>
		protected override object ConvertTextToValue(string text) {
			// Called from the base constructor's binding before m_converter is assigned, so it can
			// run while m_converter is still null. Blank text is not passed to the converter; no
			// value is stored for it.
			if(m_converter == null || string.IsNullOrEmpty(text)) {
				return null;
			}
			return m_converter(text);
		}
	}
}
