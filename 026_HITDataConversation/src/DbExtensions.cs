/*
 * Extension methods on DbConnection that read schema information: the names of user tables, and
 * the column schema of one table. Both open the connection when needed and close it in a finally
 * block. On any exception they write the message to standard error and return null instead of
 * throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using FentaVan.Extensions;

namespace HIT.Data.Conversation
{
	public static class DbExtensions
	{
		#region <Methods>

		public static List<String> GetUserTableNames(this DbConnection connection)
		{
			connection.ThrowIfNull("connection");

			List<String> result = null;

			try
			{
				connection.OpenIfNot();

				// The fourth restriction limits the rows to the table type "Table". Column index 2
				// of each row is read as the table name.
				var dataTable = connection.GetSchema("Tables", new[] { null, null, null, "Table" });
				result = new List<string>();
				for (var i = 0; i < dataTable.Rows.Count; i++)
				{
					result.Add((String)dataTable.Rows[i][2]);
				}
				connection.Close();
			}
			catch (Exception ex)
			{
				Console.Error.WriteLine(ex.Message);
			}
			finally
			{
				connection.CloseIfOpen();
			}

			return result;
		}

		public static DataTable GetUserTableSchema(this DbConnection connection, String tableName)
		{
			connection.ThrowIfNull("connection");

			DataTable result = null;

			try
			{
				connection.OpenIfNot();

				var command = connection.CreateCommand();
				// A closing bracket inside the name is doubled, so a]b becomes [a]]b] and stays
				// one quoted identifier; a null name becomes [].
				command.CommandText = String.Format("SELECT * FROM [{0}]", (tableName ?? String.Empty).Replace("]", "]]"));

				var reader = command.ExecuteReader();
				result = reader.GetSchemaTable();
			}
			catch (Exception ex)
			{
				Console.Error.WriteLine(ex.Message);
			}
			finally
			{
				connection.CloseIfOpen();
			}

			return result;
		}

		#endregion
	}
}
