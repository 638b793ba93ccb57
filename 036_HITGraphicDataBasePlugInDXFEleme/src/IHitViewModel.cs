/*
 * View-model contract exposing a header and a filter, and taking write-only database and
 * design-code values.
 */
using System.ComponentModel;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic
{
	public interface IHitViewModel : INotifyPropertyChanged
	{
		string Header { get; }
		IHitFilter Filter { get; }

		string DataBase { set; }
		string DesignCode { set; }
	}
}
