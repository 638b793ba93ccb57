/*
 * Filter contract: Match tests one wrapped element, and listeners hear about changes through
 * ConditionChanged and PropertyChanged.
 */
using System.ComponentModel;

using SellaVia.Measurement;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic
{
	public interface IHitFilter : INotifyPropertyChanged
	{
		event System.EventHandler ConditionChanged;

		bool Match(IHitElementWrapper element);

		/// <summary>
		/// Write-only, so callers can set the database but never read it back here.
		/// </summary>
		string DataBase { set; }

		bool IsXEnabled { get; set; }

		MeasurementUnit<Linear> LinearUnit { get; set; }
	}
}
