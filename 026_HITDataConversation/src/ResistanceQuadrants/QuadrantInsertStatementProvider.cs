/*
 * Builds one INSERT statement per QuadrantData for the quadrant table, with the values in column
 * order ElementID, No, M1, M2, V1, V2.
 */
using System;
using System.Globalization;
using FentaVan.Extensions;

namespace HIT.Data.Conversation.ResistanceQuadrants
{
	internal class QuadrantInsertStatementProvider
	{
		private readonly String m_tableName;

		public QuadrantInsertStatementProvider(String tableName)
		{
			m_tableName = tableName.ThrowIfNull("tableName");
		}

		public String ProvideStatement(QuadrantData data)
		{
			// Invariant formatting keeps a decimal point: 2.5 stays "2.5", where a German culture
			// would give "2,5" and split it into two values in the list.
			return String.Format("INSERT INTO {0} VALUES ({1}, {2}, {3}, {4}, {5}, {6});",
				m_tableName,
				data.ElementId,
				data.QuadrantNr,
				data.M1.ToString(CultureInfo.InvariantCulture.NumberFormat),
				data.M2.ToString(CultureInfo.InvariantCulture.NumberFormat),
				data.V1.ToString(CultureInfo.InvariantCulture.NumberFormat),
				data.V2.ToString(CultureInfo.InvariantCulture.NumberFormat));
		}
	}
}
