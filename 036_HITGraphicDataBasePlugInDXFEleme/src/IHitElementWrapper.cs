/*
 * Exposes a name together with an IHitElement contract object.
 */
using HIT.Contract;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic
{
	public interface IHitElementWrapper
	{
		string Name { get; }

		IHitElement Contract { get; }
	}
}
