/*
 * Internal by default, since it has no access modifier; implementers expose a DxfViewModel through
 * Dxf.
 */
namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
	interface IDxfProviderViewModel
	{
		DxfViewModel Dxf { get; }
	}
}
