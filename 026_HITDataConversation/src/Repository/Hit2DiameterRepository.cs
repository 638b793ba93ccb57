/*
 * Stores and finds Hit2Diameter rows in TAB_ELEMENT_BAR_DIAMETER, joined with the element
 * properties, main type and insulating width tables. Add assigns the next ID itself from MAX(ID)
 * and then runs the insert text built by the nested query factory. FindByTemplate first resolves
 * the template's properties through the shared PocoContext, then picks the diameter row whose
 * relevant diameter fields match for that main type. Map fills the diameter from a joined row and
 * passes the same row to the properties repository, so every select this factory builds must keep
 * those joins.
 */
using System;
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
	internal sealed class Hit2DiameterRepository : AbstractPocoRepository<Hit2Diameter>
	{
		/// <summary>
		/// Shared context used to reach the Hit2Properties repository, both for lookups and for
		/// mapping the joined properties columns.
		/// </summary>
		private readonly PocoContext m_context;

		public Hit2DiameterRepository(DbConnection connection, PocoContext context) : base(connection, new PocoQueryFactory())
		{
			m_context = context.ThrowIfNull(nameof(context));
		}

		private PocoQueryFactory QueryFactory => (PocoQueryFactory) base.QueryFactory;

		/// <summary>
		/// The ID is assigned before inserting because the INSERT text writes ID explicitly;
		/// returns true when the item ends up with an ID.
		/// </summary>
		public override bool Add(Hit2Diameter item)
		{
			item.ThrowIfNull(nameof(item));

			if (item.Id != null)
			{
				item.ThrowIfNull("item.Id");
			}

			// The ID is computed here as MAX(ID) + 1; for example a highest stored ID of 41 gives
			// 42, and an empty table gives 1.
			TryExecute(connection =>
					   {
						   var cmd = connection.CreateCommand();
						   cmd.CommandText = "SELECT MAX(ID) FROM TAB_ELEMENT_BAR_DIAMETER";

						   using (DataTable table = cmd.ExecuteReader().ToDataTable())
						   {
							   if (table.Rows.Count > 0)
							   {
								   // MAX over an empty table yields a single NULL row rather than
								   // no rows, so a NULL result counts as zero; the value is
								   // converted because its integer width depends on the provider.
								   object maxId = table.Rows[0][0];
								   item.Id = (maxId == null || maxId == DBNull.Value ? 0 : Convert.ToInt32(maxId, CultureInfo.InvariantCulture)) + 1;
							   }
						   }

						   return item.Id != null;
					   },
					   "Set ID",
					   "Add");

			// The fallback below runs only when the insert reports an affected row, and reads the
			// ID back through FindByTemplate if the first step left it unset.
			if(TryExecute(connection =>
					   {
						   var cmd = connection.CreateCommand();
						   cmd.CommandText = QueryFactory.GetInsertQuery(item);
						   return cmd.ExecuteNonQuery() > 0;
					   },
					   item,
					   "Add"))
			{
				if (item.Id == null)
				{
					item.Id = FindByTemplate(item).Id;
				}
			}

		    return item.Id != null;
		}

		/// <summary>
		/// Returns the one stored diameter whose properties and type-relevant diameter fields match
		/// the template, or null when none match; SingleOrDefault throws if several match. Throws
		/// InvalidOperationException when the template's properties are not stored.
		/// </summary>
		public override Hit2Diameter FindByTemplate(Hit2Diameter template)
		{
			Hit2Properties properties = m_context.GetPocoRepository<Hit2Properties>().FindByTemplate(template.Properties);

			if (properties == null)
			{
				throw new InvalidOperationException("Kann keinen Produktmerkmale aus der Datenbank ermitteln");
			}

			// The identifying fields depend on the lower-cased main type: mv, mvx and md compare
			// ZsD; zv, zd, zvx and zdx compare QsD; dd compares both. The switch runs per
			// comparison, so an unknown main type throws ArgumentException only once a row is
			// compared.
			Func<Hit2Diameter, Hit2Diameter, bool> diameterCompare = (d1, d2) =>
			                                                         {
				                                                         switch (template.Properties.MainType.ToLower())
				                                                         {
							                                                 case "mv":
							                                                 case "mvx":
							                                                 case "md":
								                                                 return d1.ZsD == d2.ZsD;
							                                                 case "zv":
							                                                 case "zd":
							                                                 case "zvx":
							                                                 case "zdx":
								                                                 return d1.QsD == d2.QsD;
							                                                 case "dd":
								                                                 return d1.QsD == d2.QsD && d1.ZsD == d2.ZsD;
							                                                 default:
								                                                 throw new ArgumentException("Unbekannter Haupttyp");
				                                                         }
			                                                         };

			return this.Where(diameter => diameterCompare(diameter, template))
					   .Where(diameter => diameter.Properties.Id == properties.Id)
					   .SingleOrDefault();
		}

		/// <summary>
		/// Each column is registered under its table-qualified and its plain name, so the setter
		/// applies whichever form the joined result column carries.
		/// </summary>
		internal override void InitRowMapper(DataRowMapper<Hit2Diameter> mapper)
		{
			mapper.Mappings.Add("TAB_ELEMENT_BAR_DIAMETER.Id", (r, c, o) => o.Id = r.Field<int>(c));
			mapper.Mappings.Add("Id", (r, c, o) => o.Id = r.Field<int>(c));
			mapper.Mappings.Add("TAB_ELEMENT_BAR_DIAMETER.ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
			mapper.Mappings.Add("ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
			mapper.Mappings.Add(nameof(Hit2Diameter.QsD), (r, c, o) => o.QsD = r.Field<int>(c));
			mapper.Mappings.Add(nameof(Hit2Diameter.ZsD), (r, c, o) => o.ZsD = r.Field<int>(c));
			mapper.Mappings.Add(nameof(Hit2Diameter.ExcludedHalve), (r, c, o) => o.ExcludedHalve = r.Field<bool>(c));
			mapper.Mappings.Add(nameof(Hit2Diameter.QuartersExcluded), (r, c, o) => o.QuartersExcluded = r.Field<bool>(c));
		}

		internal override Hit2Diameter Map(DataRow row)
		{
			// The row comes from the joined select, so it also holds the properties columns that
			// the properties repository maps into Properties.
			Hit2Diameter diameter = base.Map(row);
			diameter.Properties = m_context.GetPocoRepository<Hit2Properties>().Map(row);
			return diameter;
		}

		private class PocoQueryFactory : IPocoQueryFactory<Hit2Diameter>
		{

			/// <summary>
			/// The comma joins are bound by WHERE: properties to main type by ID, properties to
			/// insulating width by name, and diameter to properties through ElementId.
			/// </summary>
			public string GetSelectQuery()
			{
				return "SELECT * FROM TAB_ELEMENT_BAR_DIAMETER, TAB_ELEMENT_PROPERTIES, TAB_ELEMENT_MAINTYPE, TAB_INSULATING_WIDTH "
					  + "WHERE (TAB_ELEMENT_PROPERTIES.MainType = TAB_ELEMENT_MAINTYPE.ID) "
					  + "AND (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = TAB_INSULATING_WIDTH.Name) "
					  + "AND (TAB_ELEMENT_BAR_DIAMETER.ElementId = TAB_ELEMENT_PROPERTIES.ID)";
			}

			/// <summary>
			/// Appends one AND clause per filter that is set and leaves the base query unchanged
			/// when none are. Text values have single quotes doubled; e.g. MainType mv adds AND
			/// (TAB_ELEMENT_MAINTYPE.MainType = 'mv'). Length uses the invariant culture so its
			/// decimal separator is a dot.
			/// </summary>
			public string GetSelectQuery(PocoPredicateBuilder builder)
			{
				builder.ThrowIfNull(nameof(builder));

				string select = GetSelectQuery();
				var   sb = new StringBuilder();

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

				return select +
				       sb;
			}

			/// <summary>
			/// Rejects an ElementId of zero or less before building the text; the ID that Add set
			/// is written explicitly.
			/// </summary>
			public string GetInsertQuery(Hit2Diameter item)
			{
				if (item.ElementId <= 0)
				{
					throw new ArgumentException("Schlechte ElementId", nameof(item.ElementId));
				}

				return String.Format(CultureInfo.InvariantCulture, "INSERT INTO TAB_ELEMENT_BAR_DIAMETER(ID, ElementId, QsD, ZsD, ExcludedHalve, QuartersExcluded) VALUES({0}, {1}, {2}, {3}, {4}, {5})", item.Id, item.ElementId, item.QsD, item.ZsD, item.ExcludedHalve, item.QuartersExcluded);
			}

			/// <summary>
			/// Placeholder {0} is the ID and goes into the WHERE clause, while {1} to {5} fill the
			/// SET list in argument order.
			/// </summary>
			public string GetUpdateQuery(Hit2Diameter item)
			{
				return String.Format("UPDATE TAB_ELEMENT_BAR_DIAMETER SET QsD = {1}, ZsD = {2}, ExcludedHalve = {3}, QuartersExcluded = {4}, ElementId = {5} WHERE ID = {0}", item.Id, item.QsD, item.ZsD, item.ExcludedHalve, item.QuartersExcluded, item.ElementId);
			}

			public string GetRemoveByIdQuery(Int32 id)
			{
				return $"DELETE FROM TAB_ELEMENT_BAR_DIAMETER WHERE ID = {id}";
			}
		}
	}
}
