/*
 * Stores and finds Hit2Height rows in TAB_ELEMENT_HEIGHT, each tied to a bar diameter row through
 * ElementID. Add makes sure the diameter is stored first, asking the diameter repository from the
 * shared PocoContext to find or add it, then writes its own INSERT and reads the new ID back as
 * MAX(ID). AddRange requires diameters that already have IDs and numbers the new rows by counting
 * up from MAX(ID). Mapping chains through the diameter repository, which in turn maps the
 * properties, so the select joins all five tables.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Globalization;
using System.Linq;
using System.Text;
using FentaVan.Extensions;
using HIT.Data.Elements.Poco;

namespace HIT.Data.Conversation.Repository
{
	internal sealed class Hit2HeightRepository : AbstractPocoRepository<Hit2Height>
	{
		private readonly PocoContext m_context;

		public Hit2HeightRepository(DbConnection connection, PocoContext context) : base(connection, new PocoQueryFactory())
		{
			m_context = context.ThrowIfNull(nameof(context));
		}

		private PocoQueryFactory QueryFactory => (PocoQueryFactory) base.QueryFactory;

		/// <summary>
		/// Requires an item without ID and with a diameter; returns true when an ID was read back
		/// after a successful insert.
		/// </summary>
		public override bool Add(Hit2Height item)
		{
			if (item.Id != null)
			{
				throw new ArgumentException($"Der Parameter darf keine Id haben");
			}

			if (item.Diameter == null)
			{
				throw new ArgumentException("Schlechter Durchmesser");
			}

			// An unsaved diameter is replaced by its stored match if one exists; otherwise it is
			// added, which sets its ID in place.
			if (item.Diameter.Id == null)
			{
				var diameterRepository = m_context.GetPocoRepository<Hit2Diameter>();
				Hit2Diameter foundDiameter = diameterRepository.FindByTemplate(item.Diameter);

				if (foundDiameter == null)
				{
					diameterRepository.Add(item.Diameter);
				}
				else
				{
					item.Diameter = foundDiameter;
				}

				if (item.Diameter == null)
				{
					throw new InvalidOperationException("Kann keinen Durchmesser aus der Datenbank ermitteln");
				}
			}

			// ElementId is taken from the stored diameter.
			item.ElementId = item.Diameter.Id.Value;

			// The INSERT leaves ID to the database, so the new ID is read afterwards as the
			// largest ID in the table, and only when the insert affected a row.
			if (TryExecute(connection =>
					   {
						   var cmd = connection.CreateCommand();
						   cmd.CommandText = String.Format(CultureInfo.InvariantCulture, "INSERT INTO TAB_ELEMENT_HEIGHT(ElementID, Height)VALUES({0}, {1})", item.ElementId, item.Height);
						   return cmd.ExecuteNonQuery() > 0;
					   },
					   "Insert",
					   "Add"))
			{
				TryExecute(connection =>
						   {
							   var cmd = connection.CreateCommand();
							   cmd.CommandText = "SELECT MAX(ID) FROM TAB_ELEMENT_HEIGHT";

							   using (DataTable table = cmd.ExecuteReader().ToDataTable())
							   {
								   if (table.Rows.Count > 0)
								   {
									   item.Id = table.Rows[0].Field<Int32>(0);
								   }
							   }

						   return item.Id != null;
					   },
					   "Set ID",
					   "Add");
			}

			return item.Id != null;
		}

		/// <summary>
		/// All elements are checked before any insert, so a rejected batch leaves the table
		/// untouched. Returns the number of rows inserted.
		/// </summary>
		public override int AddRange(IEnumerable<Hit2Height> elements)
		{
			elements.ThrowIfNull(nameof(elements));

			var elementList = elements.ToList();

			if (elementList.Any(element => element.Id != null))
			{
				throw new ArgumentException("Die Elemente dürfen keine Id haben.");
			}

			if (elementList.Any(element => element.Diameter?.Id == null))
			{
				throw new ArgumentException("Die Elemente müssen alle einen Durchmesser mit gültiger Id haben.");
			}

			int count = elementList.Count;
			int added = 0;

			// MAX(ID) is read once and each successful insert takes the next number; e.g. with a
			// highest ID of 10 and three inserts the elements get 11, 12 and 13. A failed insert
			// uses no number and is not counted.
			TryExecute(connection =>
						{
							var cmd = connection.CreateCommand();
							cmd.CommandText = "SELECT MAX(ID) FROM TAB_ELEMENT_HEIGHT";

							int maxId = 0;

							using (DataTable table = cmd.ExecuteReader().ToDataTable())
							{
								if (table.Rows.Count > 0)
								{
									// An empty height table yields NULL for MAX(ID), which is
									// taken as 0.
									maxId = table.Rows[0].Field<Int32?>(0) ?? 0;
								}
							}

							elementList.ForEach(element =>
													{
														cmd = connection.CreateCommand();

														// Uses each element's ElementId as already set;
														// unlike Add, it is not copied from the diameter
														// here.
														var sql = String.Format(CultureInfo.InvariantCulture, "INSERT INTO TAB_ELEMENT_HEIGHT(ElementID, Height)VALUES({0}, {1})", element.ElementId, element.Height);
												cmd.CommandText = sql;

														if (cmd.ExecuteNonQuery() > 0)
														{
															element.Id = ++maxId;
															++added;
														}
													});

							// The lambda reports success only when every element was inserted, but
							// the method returns the running count either way; an empty list still
							// runs the MAX query and returns 0.
							return added == count;

						},
						"Insert",
						"AddRange");

			return added;
		}

		/// <summary>
		/// Resolves the template's diameter first and throws if it is not stored, then returns the
		/// single row with exactly equal Height and that diameter's ID, or null; several matches
		/// throw.
		/// </summary>
		public override Hit2Height FindByTemplate(Hit2Height template)
		{
			Hit2Diameter diameter = m_context.GetPocoRepository<Hit2Diameter>().FindByTemplate(template.Diameter);

			if (diameter == null)
			{
				throw new InvalidOperationException("Kann keinen Durchmesser aus der Datenbank ermitteln");
			}
			return this.Where(height => height.Height == template.Height)
					   .Where(height => height.Diameter.Id == diameter.Id)
					   .SingleOrDefault();
		}

		/// <summary>
		/// Column names are registered both qualified and plain, as in the diameter repository;
		/// Height is read as a double.
		/// </summary>
		internal override void InitRowMapper(DataRowMapper<Hit2Height> mapper)
		{
			mapper.Mappings.Add("TAB_ELEMENT_HEIGHT.Id", (r, c, o) => o.Id = r.Field<int>(c));
			mapper.Mappings.Add("Id", (r, c, o) => o.Id = r.Field<int>(c));
			mapper.Mappings.Add("TAB_ELEMENT_HEIGHT.ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
			mapper.Mappings.Add("ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
			mapper.Mappings.Add("Height", (r, c, o) => o.Height = r.Field<Double>(c));
		}

		internal override Hit2Height Map(DataRow row)
		{
			// The same joined row feeds the diameter repository, whose Map also fills the
			// diameter's properties.
			Hit2Height result = base.Map(row);
			result.Diameter = m_context.GetPocoRepository<Hit2Diameter>().Map(row);
			return result;
		}

		private class PocoQueryFactory : IPocoQueryFactory<Hit2Height>
		{
			public string GetSelectQuery()
			{
				// Extends the diameter join with height rows whose ElementId points at a diameter
				// ID.
				return "SELECT * FROM TAB_ELEMENT_HEIGHT, TAB_ELEMENT_BAR_DIAMETER, TAB_ELEMENT_PROPERTIES, TAB_ELEMENT_MAINTYPE, TAB_INSULATING_WIDTH "
					  + "WHERE (TAB_ELEMENT_PROPERTIES.MainType = TAB_ELEMENT_MAINTYPE.ID) "
					  + "AND (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = TAB_INSULATING_WIDTH.Name) "
					  + "AND (TAB_ELEMENT_BAR_DIAMETER.ElementId = TAB_ELEMENT_PROPERTIES.ID) "
					  + "AND (TAB_ELEMENT_HEIGHT.ElementId = TAB_ELEMENT_BAR_DIAMETER.ID)";
			}

			/// <summary>
			/// Same filters as the diameter factory plus Height, which uses the invariant culture
			/// so its decimal separator is a dot.
			/// </summary>
			public string GetSelectQuery(PocoPredicateBuilder builder)
			{
				builder.ThrowIfNull(nameof(builder));

				string       select = GetSelectQuery();
				StringBuilder sb = new StringBuilder();

				if (!String.IsNullOrEmpty(builder.MainType))
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_MAINTYPE.MainType = '{0}')", builder.MainType.Replace("'", "''"));
				}

				if (!String.IsNullOrEmpty(builder.Prefix))
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.Prefix = '{0}')", builder.Prefix.Replace("'", "''"));
				}

				if (builder.InsulatingWidth != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = '{0}')", builder.InsulatingWidth.Value.ToString());
				}

				if (builder.TB != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.TB = {0})", builder.TB);
				}

				if (builder.SB != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.SB = {0})", builder.SB);
				}

				if (builder.CSB != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.CSB = {0})", builder.CSB);
				}

				if (builder.Length != null)
				{
					sb.AppendFormat(CultureInfo.InvariantCulture, " AND (TAB_ELEMENT_PROPERTIES.Length = {0})", builder.Length);
				}

				if (builder.QsD != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.QsD = {0})", builder.QsD);
				}

				if (builder.ZsD != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.ZsD = {0})", builder.ZsD);
				}

				if (builder.ExcludedHalve != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.ExcludedHalve = {0})", builder.ExcludedHalve);
				}

				if (builder.QuartersExcluded != null)
				{
					sb.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.QuartersExcluded = {0})", builder.QuartersExcluded);
				}
				if (builder.Height != null)
				{
					sb.AppendFormat(CultureInfo.InvariantCulture, " AND (TAB_ELEMENT_HEIGHT.Height = {0})", builder.Height);
				}

				return select +
				       sb;
			}

			/// <summary>
			/// Add and AddRange build their INSERT text themselves, so insert and update texts are
			/// not supported for heights.
			/// </summary>
			public string GetInsertQuery(Hit2Height item)
			{
				throw new NotSupportedException();
			}

			public string GetUpdateQuery(Hit2Height item)
			{
				throw new NotSupportedException();
			}

			public string GetRemoveByIdQuery(Int32 id)
			{
				return $"DELETE FROM TAB_ELEMENT_HEIGHT WHERE ID = {id}";
			}
		}
	}
}
