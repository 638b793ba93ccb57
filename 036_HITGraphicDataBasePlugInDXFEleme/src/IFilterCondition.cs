/*
 * Describes a filter condition as an enabled flag plus a selected item.
 */
using System;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic
{
	public interface IFilterCondition
	{
		[Obsolete]
		event EventHandler ConditionChanged;

		bool IsEnabled { get; }

		Object SelectedItem { get; }
	}

	public interface IFilterCondition<T> : IFilterCondition
	{
		/// <summary>
		/// Hides the object-typed SelectedItem, so an implementer must supply both.
		/// </summary>
		new T SelectedItem { get; }
	}
}
