using System.ComponentModel;
using FentaVan.Extensions;

namespace HIT.Windows.ViewModels
{
	/// <summary>
	/// Represents the ViewModel of a Button.
	/// </summary>
	public class ButtonViewModel : FentaVan.Windows.ViewModels.ButtonViewModel
	{
		private bool m_isDefault;
		private bool m_isCancel;
		/// <summary>
		/// The change arguments are built once per type and reused, so handlers can match them by
		/// reference instead of by property name.
		/// </summary>
		private static readonly PropertyChangedEventArgs m_isDefaultArgs = EventExtensions.CreatePropertyChangedArgs<ButtonViewModel>(o => o.IsDefault);
		private static readonly PropertyChangedEventArgs m_isCancelArgs = EventExtensions.CreatePropertyChangedArgs<ButtonViewModel>(o => o.IsCancel);

		/// <summary>
		/// Initializes a new instance of the <see cref="HIT.Windows.ViewModels.ButtonViewModel"/> class.
		/// </summary>
		public ButtonViewModel()
		{
		}


		/// <summary>
		/// Gets or sets a boolean value that indicates whether this button should handle the Enter key.
		/// </summary>
		/// <value><c>true</c> if this button is default; otherwise, <c>false</c>.</value>
		public bool IsDefault
		{
			get { return m_isDefault; }
			set
			{
				// Raising the event only on a real change keeps bindings from refreshing when the
				// same value is assigned again.
				if (!Equals(m_isDefault, value))
				{
					m_isDefault = value;
					this.firePropertyChangedEvent(m_isDefaultArgs);
				}
			}
		}


		/// <summary>
		/// Gets or sets a boolean value that indicates whether this button should handle the Esc key.
		/// </summary>
		/// <value><c>true</c> if this button is cancel; otherwise, <c>false</c>.</value>
		public bool IsCancel
		{
			get { return m_isCancel; }
			set
			{
				// The setter notifies only when the value differs, so assigning the current value
				// raises no event.
				if (!Equals(m_isCancel, value))
				{
					m_isCancel = value;
					this.firePropertyChangedEvent(m_isCancelArgs);
				}
			}
		}
	}
}
