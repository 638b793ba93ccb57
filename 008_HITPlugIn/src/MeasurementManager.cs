using System;
using System.ComponentModel;
using FentaVan.WPF.Controls;
using SellaVia.Common;
using SellaVia.Measurement;
using HIT.Project;

namespace HIT.PlugIn {
	/// <summary>
	/// This class offers various properties, events and methods to geing notified on changes regarding specific measurement system units.
	/// </summary>
	public sealed class MeasurementManager : AbstractViewModel, INotifyPropertyChanged {
		private readonly IHitMeasurementService m_measurementService;

		/// <summary>
		/// Initializes a new instance of the <see cref="MeasurementManager"/> class.
		/// </summary>
		/// <param name="measurementService">The measurement service. Must not be <c>null</c>.</param>
		public MeasurementManager(IMeasureUnitService measurementService) {
			// The cast throws InvalidCastException when the service does not also implement
			// IHitMeasurementService.
			m_measurementService = (IHitMeasurementService)MeasurementExtensions.ThrowIfNull(() => measurementService);

			// The subscription is never removed, so the service keeps this manager alive for as
			// long as the service lives.
			m_measurementService.MeasureUnitChanged += OnMeasureUnitChanged;
			MainLinearUnit = m_measurementService.MainLinearUnit;
		}

		#region main linear unit
		/// <summary>
		/// Public static args shared by every instance; listeners receive this same object each
		/// time.
		/// </summary>
		public static readonly PropertyChangedEventArgs m_mainLinearUnitArgs = LambdaHelper.CreatePropertyChangedArgs<MeasurementManager>(o => o.MainLinearUnit);

		private MeasurementUnit<Linear> m_mainLinearUnit;

		/// <summary>
		/// Gets the unit of the main linear measurement unit group.
		/// </summary>
		/// <value>
		/// The unit of the main linear measurement unit group.
		/// </value>
		public MeasurementUnit<Linear> MainLinearUnit {
			get { return m_mainLinearUnit; }
			set {
				if(!Equals(m_mainLinearUnit, value)) {
					m_mainLinearUnit = value;
					firePropertyChangedEvent(m_mainLinearUnitArgs);
				}
			}
		}
		#endregion

		private void OnMeasureUnitChanged(object sender, EventArgs e) {
			// Reads the unit again from the service; the setter raises PropertyChanged only when
			// the unit actually differs.
			MainLinearUnit = m_measurementService.MainLinearUnit;
		}
	}
}
