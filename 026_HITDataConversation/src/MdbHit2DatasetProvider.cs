/*
 * Loads the joined element data of a HIT database file into a DataSet through the Jet OLE DB 4.0
 * provider, and exposes the connection so later steps can reuse it. The connection is created once
 * from the file name. It is open only while GetDataSet runs.
 */
using System;
using System.Data;
using System.Data.Common;
using JetOleDb;
using HIT.Contract;

namespace HIT.Data.Conversation
{
	public class MdbHit2DatasetProvider : IHit2DatasetProvider
	{
		private readonly OleDbConnection m_connection;

		public MdbHit2DatasetProvider(String fileName)
		{
			m_connection = new OleDbConnection(getConnectionString(fileName));
		}

		#region <Properties>

		/// <summary>
		/// The explicit interface member returns the same connection as the typed property.
		/// Interface callers get a DbConnection; direct callers get the OleDbConnection.
		/// </summary>
		DbConnection IHit2DatasetProvider.Connection
		{
			get { return m_connection; }
		}

		public OleDbConnection Connection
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
				// A single query joins seven tables through the WHERE conditions into one result
				// table, which becomes Tables[0]. ConversationCore.AddQuadrantValues reads its
				// rows from there.
				OleDbDataAdapter dataAdapter = new OleDbDataAdapter(new OleDbCommand("SELECT * FROM TAB_CONCRETES, TAB_ELEMENT_MAINTYPE, TAB_ELEMENT_HEIGHT, TAB_ELEMENT_PROPERTIES, TAB_ELEMENT_RESISTANCE, TAB_INSULATING_WIDTH, TAB_ELEMENT_BAR_DIAMETER WHERE ((TAB_ELEMENT_MAINTYPE.ID=TAB_ELEMENT_PROPERTIES.MainType) And (TAB_ELEMENT_PROPERTIES.InsulatingWidthName= TAB_INSULATING_WIDTH.Name) And (TAB_ELEMENT_HEIGHT.ElementID= TAB_ELEMENT_BAR_DIAMETER.ID) And ( TAB_ELEMENT_BAR_DIAMETER.ElementID=TAB_ELEMENT_PROPERTIES.ID) And (TAB_ELEMENT_RESISTANCE.ElementID=TAB_ELEMENT_HEIGHT.ID) And (TAB_ELEMENT_RESISTANCE.ConcreteID=TAB_CONCRETES.ID))", m_connection));
				dataAdapter.Fill(dataSet);
			}
			catch (Exception ex)
			{
				// Errors are only printed to the console. The caller gets the DataSet as far as it
				// was filled, possibly with no tables at all.
				Console.WriteLine(ex.Message);
			}
			finally
			{
				// The connection is left closed whether the fill succeeded or failed.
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
			return String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Jet OLEDB:Database Password=YOUR_DB_PASSWORD;", fileName);
		}

		#endregion
	}
}
