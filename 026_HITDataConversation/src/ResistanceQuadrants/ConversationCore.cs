/*
 * Moves the resistance values of a HIT database file from four columns of TAB_ELEMENT_RESISTANCE
 * into a separate quadrant table. Start runs the steps in order: read the joined data, create the
 * quadrant table if it is missing, insert one row per element and quadrant, then drop the old M1,
 * M2, V1, V2 columns. The cancellation token is checked only between steps. Progress and step
 * messages go to the optional callbacks in Settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using JetOleDb;
using System.Text;
using System.Threading;
using FentaVan.Extensions;

namespace HIT.Data.Conversation.ResistanceQuadrants
{
	public sealed class ConversationCore
	{
		#region <Fields>

		private const String m_quadrantTableName = "TAB_ELEMENT_RESISTANCE_QUADRANTS";

		private readonly String m_fileName;
		/// <summary>
		/// Keys are lower-case main-type codes. A main type outside these five makes the lookup in
		/// GetQuadrantData throw KeyNotFoundException.
		/// </summary>
		private readonly Dictionary<String, AbstractQuadrantBuilder> m_quadrantBuilders;

		#endregion
		#region <Constructors>

		public ConversationCore(String fileName)
		{
			m_fileName = fileName.ThrowIfNull("fileName");

			m_quadrantBuilders = new Dictionary<String, AbstractQuadrantBuilder>();
			m_quadrantBuilders.Add("mv", new MvQuadrantBuilder());
			m_quadrantBuilders.Add("zv", new ZvQuadrantBuilder());
			m_quadrantBuilders.Add("zd", new ZDQuadrantBuilder());
			m_quadrantBuilders.Add("dd", new DdQuadrantBuilder());
			m_quadrantBuilders.Add("md", new MdQuadrantBuilder());
		}

		#endregion
		#region <Properties>

		public ConversationCoreSettings Settings { get; set; }

		#endregion
		#region <Methods>

		public void Start(CancellationToken token)
		{
			// Every later step reuses this provider's connection. GetDataSet closes it again, and
			// each step reopens it as needed.
			MdbHit2DatasetProvider hit2DatasetProvider = new MdbHit2DatasetProvider(m_fileName);
			DataSet dataSet = hit2DatasetProvider.GetDataSet();
			if (ShouldCancel(token))
			{
				return;
			}

			AddQuadrantTable(hit2DatasetProvider.Connection);
			if (ShouldCancel(token))
			{
				return;
			}

			AddQuadrantValues(hit2DatasetProvider.Connection, dataSet);
			if (ShouldCancel(token))
			{
				return;
			}

			// This runs last: it throws unless the quadrant table exists, and once the columns are
			// gone the values remain only in the quadrant table.
			DropOldResistanceColumns(hit2DatasetProvider.Connection);
		}

		public void AddQuadrantTable(OleDbConnection connection)
		{
			// Creation is skipped when the table already exists. The primary key on (ElementID,
			// No) allows one row per element and quadrant, so a duplicate pair fails on insert.
			if (connection.GetTableNames().Contains(m_quadrantTableName) == false)
			{
				Report("Trying to add quadrant resistance table");
				try
				{
					connection.OpenIfNot();
					StringBuilder stringBuilder = new StringBuilder();
					stringBuilder.Append(String.Format("CREATE TABLE {0} (", m_quadrantTableName));
					stringBuilder.Append("[ElementID] INT,");
					stringBuilder.Append("[No] INT,");
					stringBuilder.Append("[M1] Double,");
					stringBuilder.Append("[M2] Double,");
					stringBuilder.Append("[V1] Double,");
					stringBuilder.Append("[V2] Double,");
					stringBuilder.Append("CONSTRAINT PK_QuadrantID PRIMARY KEY ([ElementID],[No]));");
					new OleDbCommand(stringBuilder.ToString(), connection).ExecuteNonQuery();
				}
				finally
				{
					// The connection is closed when Settings is null or CloseAfterTask is true;
					// otherwise it stays open for the next step.
					if (Settings == null || Settings.CloseAfterTask)
					{
						connection.CloseIfOpen();
					}
				}
			}
		}

		public void AddQuadrantValues(OleDbConnection connection, DataSet dataSet)
		{
			Report(String.Format("Converting resistance values to table '{0}'", m_quadrantTableName));

			// Only the first table of the DataSet is read, and the indexer throws if there is
			// none, as after a failed GetDataSet. Each row yields one to four quadrants, depending
			// on its builder.
			DataRowCollection rows = dataSet.Tables[0].Rows;
			List<QuadrantData> quadrants = new List<QuadrantData>();
			for (Int32 i = 0; i < rows.Count; i++)
			{
				quadrants.AddRange(GetQuadrantData(rows[i]));
			}

			QuadrantInsertStatementProvider insertHelper = new QuadrantInsertStatementProvider(m_quadrantTableName);
			try
			{
				connection.OpenIfNot();
				quadrants.ForEach(quadrant =>
				{
					new OleDbCommand(insertHelper.ProvideStatement(quadrant), connection).ExecuteNonQuery();
					// Progress is the share already inserted before this quadrant. With 4
					// quadrants the reports are 0, 25, 50 and 75.
					Report(100.0 / quadrants.Count * quadrants.IndexOf(quadrant));
				});
			}
			finally
			{
				if (Settings == null || Settings.CloseAfterTask)
				{
					connection.CloseIfOpen();
				}
			}
		}

		public void DropOldResistanceColumns(OleDbConnection connection)
		{
			// Columns are dropped only once the quadrant table exists.
			if (connection.GetTableNames().Contains(m_quadrantTableName) == false)
			{
				throw new InvalidOperationException();
			}

			Report(String.Format("Removing columns from table '{0}'", "TAB_ELEMENT_RESISTANCE"));

			String[] columns = new String[]{ "M1", "M2", "V1", "V2" };
			try
			{
				connection.OpenIfNot();
				for (Int32 i = 0; i < columns.Length; i++)
				{
					new OleDbCommand(String.Format("ALTER TABLE {0} DROP COLUMN {1};", "TAB_ELEMENT_RESISTANCE", columns[i]), connection).ExecuteNonQuery();
					// After each drop, the share done before it is reported: 0, 25, 50 and 75 for
					// the four columns.
					Report(100.0 / columns.Length * i);
				}
			}
			finally
			{
				if (Settings == null || Settings.CloseAfterTask)
				{
					connection.CloseIfOpen();
				}
			}
		}

		#endregion
		#region <Helper>

		private IEnumerable<QuadrantData> GetQuadrantData(DataRow row)
		{
			// The id and the main type are read under table-qualified column names. The values are
			// made positive here and get their quadrant signs in the builder.
			Int32 elementId = (Int32)row["TAB_ELEMENT_RESISTANCE.Id"];
			Double m1 = Math.Abs((Double)row["M1"]);
			Double m2 = Math.Abs((Double)row["M2"]);
			Double v1 = Math.Abs((Double)row["V1"]);
			Double v2 = Math.Abs((Double)row["V2"]);

			var concreteId = row["TAB_ELEMENT_MAINTYPE.MainType"].ToString();
			AbstractQuadrantBuilder quadrantBuilder = m_quadrantBuilders[concreteId.ToLower()];
			return quadrantBuilder.GetQuadrants(elementId, m1, m2, v1, v2);
		}

		private Boolean ShouldCancel(CancellationToken token)
		{
			return token != null && token.IsCancellationRequested;
		}

		private void Report(Double percent)
		{
			if (Settings != null && Settings.ProgressLogCallBack != null)
			{
				// The percentage is truncated, so 33.3 becomes 33.
				Settings.ProgressLogCallBack((Int32)percent);
			}
		}

		private void Report(String message)
		{
			if (Settings != null && Settings.TaskLogCallBack != null)
			{
				Settings.TaskLogCallBack(message);
			}
		}

		#endregion
	}
}
