/*
 * Base class for repositories that store one POCO type through SQL text produced by an
 * IPocoQueryFactory. Each CRUD method wraps its work in TryExecute, which opens the shared
 * connection, runs a callback, traces failures and, while AutoClose is true, closes the connection
 * again. Rows read by Select become objects through a DataRowMapper that is built on first use and
 * configured by the subclass in InitRowMapper. Enumerating the repository runs a full Select each
 * time.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;

using FentaVan.Extensions;

using HIT.Contract;
using HIT.Data.Elements.Poco;

namespace HIT.Data.Conversation.Repository
{
	public abstract class AbstractPocoRepository<T> : IRepository<T>, IEnumerable<T> where T : AbstractPocoBase, new()
	{
		#region <Fields>

		private readonly DbConnection m_connection;
		/// <summary>
		/// Because the mapper is built lazily, InitRowMapper runs at the first Map call, after the
		/// subclass constructor has finished, rather than inside this base constructor.
		/// </summary>
		private readonly Lazy<DataRowMapper<T>> m_rowMapper;
		private readonly IPocoQueryFactory<T> m_queryFactory;

		#endregion
		#region <Methods>

		[Obsolete("Teils Problematisch, was die Logik bzw. die Performance angeht. Select mit Builder-Parameter ist vorzuziehen.")]
		public abstract T FindByTemplate(T item);

		internal abstract void InitRowMapper(DataRowMapper<T> mapper);

		#endregion
		#region <Constructors>

		private AbstractPocoRepository()
		{
			m_rowMapper = new Lazy<DataRowMapper<T>>(createRowMapper);

			// By default each operation closes the connection afterwards. Set AutoClose to false
			// to keep it open across several calls.
			AutoClose = true;
		}

		internal AbstractPocoRepository(DbConnection connection, IPocoQueryFactory<T> queryFactory) : this()
		{
			m_connection = connection.ThrowIfNull("connection");
			m_queryFactory = queryFactory.ThrowIfNull("queryFactory");
		}

		#endregion
		#region <Properties>

		public Boolean AutoClose { get; set; }

		public DbConnection Connection
		{
			get { return m_connection; }
		}

		internal IPocoQueryFactory<T> QueryFactory
		{
			get { return m_queryFactory; }
		}

		#endregion
		#region <IEnumerable<T>>

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		public IEnumerator<T> GetEnumerator()
		{
			return (Select() ?? new List<T>()).GetEnumerator();
		}

		#endregion
		#region <IRepository>

		void IRepository<T>.Add(T item)
		{
			Add(item);
		}

		void IRepository<T>.Remove(T item)
		{
			Remove(item);
		}

		[Obsolete("Nicht unterstützt")]
		void IRepository<T>.Submit()
		{
			// Add, Update and Remove execute their SQL at once, so this member only throws.
			throw new NotSupportedException();
		}

		void IRepository<T>.Update(T item)
		{
			Update(item);
		}

		#endregion
		#region <Methods - CRUD>

		public virtual Boolean Add(T item)
		{
			item.ThrowIfNull("item");
			if (item.Id != null)
			{
				item.ThrowIfNull("item.Id");
			}
			// After a successful insert, the new Id is read back by looking the item up with
			// FindByTemplate. The method returns whether item.Id holds a value after this step.
			if (TryExecute(connection =>
			{
				DbCommand command = connection.CreateCommand();
				command.CommandText = QueryFactory.GetInsertQuery(item);
				return command.ExecuteNonQuery() > 0;
			}, item, "Add"))
			{
				item.Id = FindByTemplate(item).Id;
			}
			return item.Id.HasValue;
		}

		public virtual int AddRange(IEnumerable<T> elements)
		{
			throw new NotSupportedException();
		}

		public virtual Boolean Remove(T item)
		{
			item.ThrowIfNull("item");
			// Removal works by Id only; the delete query is built from item.Id.Value.
			item.Id.ThrowIfNull("item.Id");

			return TryExecute(connection =>
			{
				DbCommand command = connection.CreateCommand();
				command.CommandText = QueryFactory.GetRemoveByIdQuery(item.Id.Value);
				return command.ExecuteNonQuery() > 0;
			}, item, "Remove");
		}

		public Int32 Remove(params Int32[] ids)
		{
			Int32 removed = 0;
			// An empty id list returns 0 without touching the connection.
			if (ids.Length == 0)
			{
				return removed;
			}

			// All deletes run inside one TryExecute, so the connection opens and closes once.
			// removed sums the affected rows: ids 3, 4, 5 where only 4 exists give 1. If a delete
			// throws, the count reached so far is still returned.
			TryExecute(connection =>
			{
				for (Int32 i = 0; i < ids.Length; i++)
				{
					DbCommand command = connection.CreateCommand();
					command.CommandText = QueryFactory.GetRemoveByIdQuery(ids[i]);
					removed += command.ExecuteNonQuery();
				}
				return removed > 0;
			}, ids, "Remove");

			return removed;
		}

		public virtual Boolean Update(T item)
		{
			return TryExecute(connection =>
			{
				DbCommand command = connection.CreateCommand();
				command.CommandText = QueryFactory.GetUpdateQuery(item);
				return command.ExecuteNonQuery() > 0;
			}, item, "Update");
		}

		public virtual IEnumerable<T> Select()
		{
			List<T> elements = new List<T>();
			Boolean result = TryExecute(connection =>
			{
				DbCommand command = connection.CreateCommand();
				command.CommandText = QueryFactory.GetSelectQuery();

				using (DataTable dataTable = command.ExecuteReader().ToDataTable())
				{
					foreach (DataRow row in dataTable.Rows)
					{
						elements.Add(Map(row));
					}
				}

				return elements.Count > 0;
			}, null, "Select");
			// Both no rows and an error give null, not an empty list; enumerating the
			// repository treats that as empty.
			return result ? elements : null;
		}

		public virtual IEnumerable<T> Select(PocoPredicateBuilder builder)
		{
			List<T> elements = new List<T>();
			Boolean result = TryExecute(connection =>
			{
				DbCommand command = connection.CreateCommand();
				command.CommandText = QueryFactory.GetSelectQuery(builder);

				using (DataTable dataTable = command.ExecuteReader().ToDataTable())
				{
					foreach (DataRow row in dataTable.Rows)
					{
						elements.Add(Map(row));
					}
				}

				return elements.Count > 0;
			}, null, "Select");
			// This follows the same null-for-empty rule as the parameterless Select; the builder
			// changes only the query text.
			return result ? elements : null;
		}

		#endregion
		#region <Helper>

		/// <summary>
		/// A false result from the action and an exception from opening or from the action both
		/// give false. Both are written to Trace with errorInfo under errorInfoCategory, so callers
		/// see only the Boolean. The connection is closed in finally only while AutoClose is true.
		/// </summary>
		protected Boolean TryExecute(Func<DbConnection, Boolean> action, object errorInfo = null, string errorInfoCategory = "")
		{
			Boolean result;
			try
			{
				m_connection.OpenIfNot();
				result = action(m_connection);
				Trace.WriteLineIf(!result, string.Format("TryExecute failed: Info = {0}", errorInfo), errorInfoCategory);
			}
			catch (Exception e)
			{
				result = false;
				Trace.WriteLine(e.Message);
				Trace.WriteLineIf(!result, string.Format("TryExecute failed: Info = {0}", errorInfo), errorInfoCategory);
			}
			finally
			{
				if (AutoClose)
				{
					m_connection.CloseIfOpen();
				}
			}
			return result;
		}

		/// <summary>
		/// The Lazy calls this on the first access to m_rowMapper.Value, which is the first Map
		/// call.
		/// </summary>
		private DataRowMapper<T> createRowMapper()
		{
			DataRowMapper<T> mapper = new DataRowMapper<T>();
			InitRowMapper(mapper);
			return mapper;
		}

		/// <summary>
		/// Virtual so a subclass can map rows another way. The default uses the lazily built
		/// mapper.
		/// </summary>
		internal virtual T Map(DataRow row)
		{
			return m_rowMapper.Value.Create(row);
		}

		#endregion
	}
}
