using System;
using System.Collections.Generic;
using System.ComponentModel;
using Hardcodet.Util.Dependencies;
using FentaVan.WPF.Controls;

namespace HIT.PlugIn.ViewModel {
	/// <summary>
	/// View model offering a text and value property for universal operating.
	/// </summary>
	public abstract class TextViewModel : AbstractViewModel {
		#region bindings
		protected readonly Dictionary<string, LambdaBinding> m_bindings;
		#endregion
		#region properties
		#region header

		private static readonly PropertyChangedEventArgs m_headerArgs = LambdaHelper.CreatePropertyChangedArgs<TextViewModel>(o => o.Header);

		private string m_header = string.Empty;

		/// <summary>
		/// Gets or sets the header displayed in front of the <see cref="Value" />.
		/// </summary>
		/// <value>
		/// The header displayed in front of the <see cref="Value" />.
		/// </value>
		public string Header {
			get { return m_header; }
			set {
				if(!string.Equals(value, m_header)) {
					m_header = value;
					firePropertyChangedEvent(m_headerArgs);
				}
			}
		}
		#endregion
		#region value

		private static readonly PropertyChangedEventArgs m_valueArgs = LambdaHelper.CreatePropertyChangedArgs<TextViewModel>(o => o.Value);

		private object m_value;

		/// <summary>
		/// Gets or sets the value which is displayed in text by <see cref="TextViewModel" /> derivates.
		/// </summary>
		/// <value>
		/// The value.
		/// </value>
		public object Value {
			get { return m_value; }
			set {
				// Compares references; an equal but different boxed value still raises
				// PropertyChanged.
				if(value != m_value) {
					m_value = value;
					firePropertyChangedEvent(m_valueArgs);
				}
			}
		}
		#endregion
		#region text

		private static readonly PropertyChangedEventArgs m_textArgs = LambdaHelper.CreatePropertyChangedArgs<TextViewModel>(o => o.Text);

		private string m_text;

		/// <summary>
		/// Gets or sets the text which is displayed by <see cref="TextViewModel"/> derivates.
		/// </summary>
		/// <value>
		/// The text which is displayed.
		/// </value>
		public string Text {
			get { return m_text; }
			set {
				if(!string.Equals(m_text, value)) {
					m_text = value;
					firePropertyChangedEvent(m_textArgs);
				}
			}
		}
		#endregion

		#region visible
		private static readonly PropertyChangedEventArgs m_isVisibleArgs = LambdaHelper.CreatePropertyChangedArgs<TextViewModel>(o => o.IsVisible);

		private bool m_isVisible = true;

		/// <summary>
		/// Gets or sets a value indicating whether this instance is visible.
		/// </summary>
		/// <value>
		///   <c>true</c> if this instance is visible; otherwise, <c>false</c>.
		/// </value>
		public bool IsVisible {
			get { return m_isVisible; }
			set {
				if(!Equals(m_isVisible, value)) {
					m_isVisible = value;
					firePropertyChangedEvent(m_isVisibleArgs);
				}
			}
		}
		#endregion
		#endregion

		#region binding keys

		protected const string TextToValueBindingKey = "Text->Value";
		#endregion
		/// <summary>
		/// Initializes a new instance of the <see cref="TextViewModel"/> class.
		/// </summary>
		public TextViewModel() {
			m_bindings = new Dictionary<string, LambdaBinding>();

			// create binding between text and value property
			m_bindings.Add(TextToValueBindingKey, LambdaBinding.BindOneWay(() => Text, () => Value, ConvertTextToValue));
		}

		#region methods
		/// <summary>
		/// Sets the value of the value model.
		/// </summary>
		/// <param name="text">The text.</param>
		[Obsolete]
		protected virtual void setValue(string text) {
		}

		/// <summary>
		/// Converts the text to a object which should be stored within the <see cref="Value"/> property.
		/// </summary>
		/// <param name="text">The text.</param>
		/// <returns>Converted value (object based).</returns>
		protected virtual object ConvertTextToValue(string text) {
			// Blank or whitespace text clears Value instead of storing whitespace.
			if(string.IsNullOrWhiteSpace(text)) {
				return null;
			}

			return text;
		}
		#endregion
	}
}
