/*
 * Maps rows of TAB_ELEMENT_PROPERTIES, joined with its main-type and insulating-width lookup
 * tables, to Hit2Properties objects, and builds the SQL text that the base repository runs. The
 * nested factory produces a joined SELECT that predicate fields can narrow, an INSERT that
 * resolves the main-type name to its ID through a subselect, and a DELETE by ID. InitRowMapper
 * tells the base class which column feeds which property.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using System.Text;
using FentaVan.Extensions;
using HIT.Data.Elements.Poco;

namespace HIT.Data.Conversation.Repository
{
	/// <summary class="Hit2PropertiesRepository">
	/// "默认"元件配置/属性仓储
	/// </summary>
	internal sealed class Hit2PropertiesRepository
		: AbstractPocoRepository<Hit2Properties>
	{
		#region ShortMethod

		public Hit2PropertiesRepository(DbConnection connection)
			: base(connection, new PocoQueryFactory())
		{ }

		private PocoQueryFactory QueryFactory
		{ get { return (PocoQueryFactory)base.QueryFactory; } }

		#endregion ShortMethod

		#region OverrideMethod

		/// <summary>
		/// 根据指定的模板elementName获取指定的元件
		/// </summary>
		/// <param name="template">模板元件</param>
		/// <returns>返回一个元件</returns>
		public override Hit2Properties FindByTemplate(Hit2Properties template)
		{
			// Scans the repository's own items with the value comparer instead of querying;
			// SingleOrDefault gives null when nothing matches and throws when more than one item
			// matches.
			return this.Cast<Hit2Properties>().Where(property => Hit2Properties.ValueComparer.Equals(property, template)).SingleOrDefault();
		}

		#endregion OverrideMethod

		internal override void InitRowMapper(DataRowMapper<Hit2Properties> mapper)
		{
			// Qualified and bare keys are both registered, so the mapping applies whether or not a
			// result column carries its table prefix.
			mapper.Mappings.Add("TAB_ELEMENT_PROPERTIES.Id", (r, c, o) => o.Id = r.Field<Int32>(c));
			mapper.Mappings.Add("Id", (r, c, o) => o.Id = r.Field<Int32>(c));

			mapper.Mappings.Add("TAB_ELEMENT_PROPERTIES.Prefix", (r, c, o) => o.Prefix = r.Field<String>(c));
			mapper.Mappings.Add("Prefix", (r, c, o) => o.Prefix = r.Field<String>(c));

			// The width is stored as a double and cast to the enum, truncating toward zero, so 2.0
			// and 2.7 both become enum value 2.
			mapper.Mappings.Add("TAB_INSULATING_WIDTH.Width", (r, c, o) => o.InsulatingWidth = (Contract.EInsulatingWidth)r.Field<Double>(c));
			mapper.Mappings.Add("Width", (r, c, o) => o.InsulatingWidth = (Contract.EInsulatingWidth)r.Field<Double>(c));

			mapper.Mappings.Add("TAB_ELEMENT_MAINTYPE.MainType", (r, c, o) => o.MainType = r.Field<String>(c));
			mapper.Mappings.Add("MainType", (r, c, o) => o.MainType = r.Field<String>(c));

			mapper.Mappings.Add("TB", (r, c, o) => o.TB = r.Field<Int32>(c));
			mapper.Mappings.Add("SB", (r, c, o) => o.SB = r.Field<Int32>(c));
			mapper.Mappings.Add("CSB", (r, c, o) => o.CSB = r.Field<Int32>(c));
			mapper.Mappings.Add("Length", (r, c, o) => o.Length = r.Field<Double>(c));
		}

		#region PocoQueryFactory

		private class PocoQueryFactory : IPocoQueryFactory<Hit2Properties>
		{
			private static String Escape(String value)
			{
				// Doubling quotes keeps a value inside its SQL literal: a'b becomes a''b.
				return value == null ? null : value.Replace("'", "''");
			}

			public String GetSelectQuery()
			{
				// The join is written as WHERE conditions, so a property row whose MainType ID or
				// InsulatingWidthName has no match in the lookup tables is left out.
				return "SELECT * FROM TAB_ELEMENT_PROPERTIES, TAB_ELEMENT_MAINTYPE, TAB_INSULATING_WIDTH WHERE (TAB_ELEMENT_PROPERTIES.MainType = TAB_ELEMENT_MAINTYPE.ID) AND (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = TAB_INSULATING_WIDTH.Name)";
			}

			public String GetSelectQuery(PocoPredicateBuilder builder)
			{
				builder.ThrowIfNull("builder");

				var sql = this.GetSelectQuery();
				var whereBuilder = new StringBuilder();

				// Each set filter appends another AND after the fixed WHERE, so order is
				// irrelevant; a builder with no fields set yields the plain select.
				if (!String.IsNullOrEmpty(builder.MainType))
				{ whereBuilder.AppendFormat(" AND (TAB_ELEMENT_MAINTYPE.MainType = '{0}')", Escape(builder.MainType)); }
				if (!String.IsNullOrEmpty(builder.Prefix))
				{ whereBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.Prefix = '{0}')", Escape(builder.Prefix)); }
				if (builder.InsulatingWidth.HasValue)
				{ whereBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = '{0}')", Escape(builder.InsulatingWidth.Value.ToString())); }
				if (builder.TB.HasValue)
				{ whereBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.TB = {0})", builder.TB); }
				if (builder.SB.HasValue)
				{ whereBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.SB = {0})", builder.SB); }
				if (builder.CSB.HasValue)
				{ whereBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.CSB = {0})", builder.CSB); }
				// Invariant culture keeps the decimal point, so 12.5 is written as 12.5 and not as
				// 12,5.
				if (builder.Length.HasValue)
				{ whereBuilder.AppendFormat(CultureInfo.InvariantCulture, " AND (TAB_ELEMENT_PROPERTIES.Length = {0})", builder.Length); }

				return sql + whereBuilder;
			}

			public String GetInsertQuery(Hit2Properties item)
			{
				// The row is inserted only if a main type with that name exists; otherwise the
				// SELECT yields nothing and no row is added, without an error. The width is
				// written as the enum's text, matching how the join compares InsulatingWidthName
				// with TAB_INSULATING_WIDTH.Name.
				return String.Format(CultureInfo.InvariantCulture,
					"INSERT INTO TAB_ELEMENT_PROPERTIES(Prefix, InsulatingWidthName, MainType, TB, SB, CSB, Length) SELECT '{0}', '{1}', MT.ID, {2}, {3}, {4}, {5} FROM TAB_ELEMENT_MAINTYPE MT WHERE MT.MainType = '{6}'",
					Escape(item.Prefix),
					item.InsulatingWidth,
					item.TB,
					item.SB,
					item.CSB,
					item.Length,
					Escape(item.MainType));
			}

			public String GetUpdateQuery(Hit2Properties item)
			{
				throw new NotImplementedException();
			}

			public String GetRemoveByIdQuery(Int32 id)
			{
				return String.Format("DELETE FROM TAB_ELEMENT_PROPERTIES WHERE ID = {0}", id);
			}
		}

		#endregion PocoQueryFactory
	}
}
