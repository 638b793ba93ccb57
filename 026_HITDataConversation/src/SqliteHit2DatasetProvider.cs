/*
 * Reads the same joined element data as MdbHit2DatasetProvider, but from a SQLite database file,
 * into a DataSet, and exposes the connection for later steps. The connection is built once from
 * the file name and is open only while GetDataSet runs.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using HIT.Contract;

namespace HIT.Data.Conversation
{
	public class SqliteHit2DatasetProvider : IHit2DatasetProvider
	{
		private readonly SQLiteConnection m_connection;

		public SqliteHit2DatasetProvider(String fileName)
		{
			m_connection = new SQLiteConnection(getConnectionString(fileName));
		}

		#region <Properties>

		/// <summary>
		/// Returns the same SQLiteConnection as the typed property, seen as a DbConnection for
		/// interface callers.
		/// </summary>
		DbConnection IHit2DatasetProvider.Connection
		{
			get { return m_connection; }
		}

		public SQLiteConnection Connection
		{
			get { return m_connection; }
		}

		#endregion
		#region <Methods>

		public DataSet GetDataSet()
		{
			DataSet dataSet = new DataSet();
			try
			{
				if (m_connection.State != ConnectionState.Open)
				{
					m_connection.Open();
				}
				// The query text is the same as MdbHit2DatasetProvider's. Its single result table
				// becomes Tables[0] of the DataSet.
				SQLiteDataAdapter dataAdapter = new SQLiteDataAdapter(new SQLiteCommand("SELECT * FROM TAB_CONCRETES, TAB_ELEMENT_MAINTYPE, TAB_ELEMENT_HEIGHT, TAB_ELEMENT_PROPERTIES, TAB_ELEMENT_RESISTANCE, TAB_INSULATING_WIDTH, TAB_ELEMENT_BAR_DIAMETER WHERE ((TAB_ELEMENT_MAINTYPE.ID=TAB_ELEMENT_PROPERTIES.MainType) And (TAB_ELEMENT_PROPERTIES.InsulatingWidthName= TAB_INSULATING_WIDTH.Name) And (TAB_ELEMENT_HEIGHT.ElementID= TAB_ELEMENT_BAR_DIAMETER.ID) And ( TAB_ELEMENT_BAR_DIAMETER.ElementID=TAB_ELEMENT_PROPERTIES.ID) And (TAB_ELEMENT_RESISTANCE.ElementID=TAB_ELEMENT_HEIGHT.ID) And (TAB_ELEMENT_RESISTANCE.ConcreteID=TAB_CONCRETES.ID))", m_connection));
				dataAdapter.Fill(dataSet);
			}
			catch (Exception ex)
			{
				// Exceptions are only written to the console. Failure can be told from an empty
				// result only by the DataSet having no tables.
				Console.WriteLine(ex.Message);
			}
			finally
			{
				// The connection is closed whether or not the fill succeeded.
				if (m_connection.State == ConnectionState.Open)
				{
					m_connection.Close();
				}
			}
			return dataSet;
		}

		#endregion
		#region <Helper>

		private String getConnectionString(String fileName)
		{
			// The builder produces the connection string from the file name and quotes the value
			// when needed, so a path with spaces or semicolons stays one setting.
			var connStrBuilder = new SQLiteConnectionStringBuilder()
			{
				DataSource = fileName,
			};
			return connStrBuilder.ConnectionString;
		}

		#endregion
	}
}
