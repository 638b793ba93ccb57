namespace RENVAREX.Data.Models.Graphic.Sc
{
	/// <summary>
	/// Anchor has no lookup method in the query interfaces.
	/// </summary>
	public enum ElementAssignmentType
	{
		/// <summary>
		/// 抗拉钢筋
		/// </summary>
		Tensionbar,

		/// <summary>
		/// 箍筋
		/// </summary>
		Stirrupbar,

		/// <summary>
		/// 抗剪钢筋
		/// </summary>
		Shearbar,

		/// <summary>
		/// 抗压钢筋
		/// </summary>
		Pressurebar,

		/// <summary>
		/// 锚筋
		/// </summary>
		Anchor,
	}
}
