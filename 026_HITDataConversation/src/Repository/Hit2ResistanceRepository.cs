/*
 * Stores and reads resistance records (M1, M2, V1, V2 per element height and concrete) in one of
 * two tables, chosen once per instance: the main resistance table or its fallback. The public
 * constructor builds a main-table repository whose fallback twin, on the fallback table, is
 * created lazily on first access and shares the connection and context; the fallback twin is its
 * own fallback. Add resolves the concrete name and height to ids before inserting and then reads
 * back the new id, while AddRange does the same in bulk with a single concrete lookup. Reads go
 * through the nested factory's seven-table join, and Map fills the height from the same row and
 * flags whether the record came from the main table.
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
using HIT.Data.Conversation.ResistanceQuadrants;
using HIT.Data.Elements.Poco;

namespace HIT.Data.Conversation.Repository
{
    /// <summary>
    /// Repository for poco object "Resistance"
    /// </summary>
    internal sealed class Hit2ResistanceRepository : AbstractPocoRepository<Hit2Resistance>
    {
        /// <summary>
        /// Source of the Hit2Height repository used to resolve and map heights; it is required, so
        /// the constructor throws on null.
        /// </summary>
        private readonly PocoContext m_context;
        /// <summary>
        /// Lazy so the second repository on the fallback table is only built when first needed; in
        /// fallback mode it yields this instance, which ends the chain after one step.
        /// </summary>
        private readonly Lazy<AbstractPocoRepository<Hit2Resistance>> m_fallBackRepository;

        internal AbstractPocoRepository<Hit2Resistance> FallbackRepository
        {
            get { return m_fallBackRepository.Value; }
        }

        /// <summary>
        /// Narrows the base factory to the nested type, which the private constructor always hands
        /// to the base, so ResistanceTableName can be reached.
        /// </summary>
        private PocoQueryFactory QueryFactory
        {
            get { return (PocoQueryFactory) base.QueryFactory; }
        }


        public Hit2ResistanceRepository(DbConnection connection, PocoContext context) : this(connection, context, false)
        {

        }

        /// <summary>
        /// fallBackMode picks the table through the PocoQueryFactory given to the base and decides
        /// what FallbackRepository returns.
        /// </summary>
        private Hit2ResistanceRepository(DbConnection connection, PocoContext context, bool fallBackMode): base(connection, new PocoQueryFactory(fallBackMode))
        {
            m_context = context.ThrowIfNull("context");
            
            if (fallBackMode)
            {
                this.m_fallBackRepository = new Lazy<AbstractPocoRepository<Hit2Resistance>>(() => this);
            }
            else
            {
                this.m_fallBackRepository = new Lazy<AbstractPocoRepository<Hit2Resistance>>(() => new Hit2ResistanceRepository(connection, context, true));
            }
        }

        /// <summary>
        /// Preconditions: no Id yet, a concrete name found in TAB_CONCRETES and a non-null height.
        /// On success the item's ElementId and Id are set and true is returned; false means the
        /// insert or the id read-back produced no Id.
        /// </summary>
        public override bool Add(Hit2Resistance resistance)
        {
            if (resistance.Id.HasValue)
                throw new ArgumentException("Der Parameter darf keine Id haben");

            int? concreteId = null;


            //Beton Ermitteln
            if (! TryExecute((connection) =>
            {
                var selectCommand = connection.CreateCommand();
                selectCommand.CommandText = "SELECT * FROM TAB_CONCRETES WHERE Concrete = @concrete";

                var concreteParameter = selectCommand.CreateParameter();
                concreteParameter.ParameterName = "@concrete";
                // A null concrete is looked up as an empty string, so it fails unless a row with
                // an empty name exists.
                concreteParameter.Value = resistance.Concrete ?? String.Empty;
                selectCommand.Parameters.Add(concreteParameter);

                using (var dataTable = selectCommand.ExecuteReader().ToDataTable())
                {
                    if (dataTable.Rows.Count > 0)
                    {
                        // Only the first matching row is used if a concrete name occurs more than
                        // once.
                        concreteId = dataTable.Rows[0].Field<int>("ID");
                        
                    }
                }

                return concreteId.HasValue;
            }, resistance.Concrete, "Add") )
            {
                throw new ArgumentException("Schlechter Beton");
            }


            if (resistance.Height == null)
                throw new ArgumentException("Schlechte Höhe");

            // A height without an Id is matched against an existing row by template or added.
            // ElementId is then taken from the stored height.
            if (!resistance.Height.Id.HasValue)
            {
                var repository = m_context.GetPocoRepository<Hit2Height>();
                var heightCheck = repository.FindByTemplate(resistance.Height);
 
                if (heightCheck == null)
                {
                    repository.Add(resistance.Height);
                }
                else
                {
                    resistance.Height = heightCheck;
                }

                if (resistance.Height == null)
                    throw new InvalidOperationException("Kann keine Höhe aus der Datenbank ermitteln");
            }

            // Nullable.Value throws InvalidOperationException if the height still carries no Id
            // after the lookup or add above.
            resistance.ElementId = resistance.Height.Id.Value;
            

            //Einfügen
            var inserted = TryExecute((connection) =>
            {
                var command = connection.CreateCommand();
                command.CommandText = String.Format(CultureInfo.InvariantCulture,"INSERT INTO {6}(ElementID, ConcreteID, M1, M2, V1, V2)" +
                                                     "VALUES({0}, '{1}', {2}, {3}, {4}, {5})", resistance.ElementId, concreteId
                                                     , resistance.M1, resistance.M2, resistance.V1, resistance.V2, QueryFactory.ResistanceTableName);

                return command.ExecuteNonQuery() > 0;
            }, "Insert", "Add");

            //Set Id
            if (inserted)
            {
                // The new Id is taken as the largest ID in the table right after the insert; with
                // existing IDs up to 57, the new row gives 58.
                TryExecute((connection) =>
                {
                    var maxIdCommand = connection.CreateCommand();
                    maxIdCommand.CommandText = String.Format("SELECT MAX(ID) FROM {0}", QueryFactory.ResistanceTableName);

                    using (var dataTable = maxIdCommand.ExecuteReader().ToDataTable())
                    {
                        if (dataTable.Rows.Count > 0)
                        {
                            resistance.Id = dataTable.Rows[0].Field<int>(0);
                        }
                    }

                    return resistance.Id.HasValue;
                }, "Set ID", "Add");
            }
            
            return resistance.Id.HasValue;
        }

        /// <summary>
        /// All checks run before any insert: no element may have an Id, every height must carry an
        /// Id, and every concrete name must exist. Returns how many rows were inserted, which can
        /// be below the element count.
        /// </summary>
        public override int AddRange(IEnumerable<Hit2Resistance> elements)
        {
            elements.ThrowIfNull("elements");

            // Materialized once so the checks and the insert loop walk the same list.
            var elementList = elements.ToList();

            if (elementList.Any((element) => element.Id.HasValue))
            {
                throw new ArgumentException("Die Elemente dürfen keine Id haben.");
            }
            if(elementList.Any((element) => element.Height == null || !element.Height.Id.HasValue))
            {
                throw new ArgumentException("Die Elemente müssen alle eine Höhe mit gültiger Id haben."); 
            }

            var concreteIds = new Dictionary<string, int>();

            //Betone auslesen
            if (!TryExecute((connection) =>
            {
                var selectCommand = connection.CreateCommand();
                selectCommand.CommandText = "SELECT * FROM TAB_CONCRETES";

                using (var dataTable = selectCommand.ExecuteReader().ToDataTable())
                {
                    foreach (DataRow row in dataTable.Rows)
                    {
                        // Dictionary.Add throws if a concrete name appears in more than one row.
                        concreteIds.Add(row.Field<string>("Concrete"), row.Field<int>("ID"));
                    }
                }

                return concreteIds.Count > 0;
            }, "Concrete", "AddRange"))
            {
                throw new InvalidOperationException("Kann Betonsorten nicht abrufen.");
            }

            //Prüfe Ungültige Beton
            if (elementList.Any((element) => !concreteIds.ContainsKey(element.Concrete)))
            {
                throw new ArgumentException("Mindestens ein Parameter hat einen ungültigen Beton.");
            }

            var count = elementList.Count;
            var added = 0;

            TryExecute((connection) =>
            {
                var command = connection.CreateCommand();

                command.CommandText = String.Format("SELECT MAX(ID) FROM {0}", QueryFactory.ResistanceTableName);

                // If the table is empty, MAX(ID) returns NULL and maxId stays 0.
                int maxId = 0;

                using (var dataTable = command.ExecuteReader().ToDataTable())
                {
                    if (dataTable.Rows.Count > 0)
                    {
                        maxId = dataTable.Rows[0].Field<int?>(0) ?? 0;
                    }
                }

                elementList.ForEach((element) =>
                {
                    command = connection.CreateCommand();
                    // Each insert uses the element's ElementId as it stands; unlike Add, it is not
                    // copied from Height.Id here.
                    command.CommandText = String.Format(CultureInfo.InvariantCulture,"INSERT INTO {6}(ElementID, ConcreteID, M1, M2, V1, V2)" +
                                                        "VALUES({0}, {1}, {2}, {3}, {4}, {5})", element.ElementId, concreteIds[element.Concrete]
                                                        , element.M1, element.M2, element.V1, element.V2, QueryFactory.ResistanceTableName);

                    if (command.ExecuteNonQuery() > 0)
                    {
                        // Ids are assigned by counting up from the maximum read before the loop,
                        // one per inserted row: with maxId 40 and three successful inserts the
                        // elements get 41, 42 and 43. An insert affecting no rows gets no Id and
                        // does not advance the counter.
                        element.Id = ++maxId;
                        added++;
                    }
                });

                return added == count;
            }, "Insert", "AddRange");

            return added;
        }

        public override Hit2Resistance FindByTemplate(Hit2Resistance item)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Id and ElementId are registered under both the table-qualified and the plain column
        /// name, so a result set using either form fills them; each lambda receives the row, the
        /// column and the target object.
        /// </summary>
        internal override void InitRowMapper(DataRowMapper<Hit2Resistance> mapper)
        {
            mapper.Mappings.Add((QueryFactory.ResistanceTableName + ".Id") , (r, c, o) => o.Id = r.Field<int>(c));
            mapper.Mappings.Add("Id", (r, c, o) => o.Id = r.Field<int>(c));

            mapper.Mappings.Add((QueryFactory.ResistanceTableName + ".ElementID"), (r, c, o) => o.ElementId = r.Field<int>(c));
            mapper.Mappings.Add("ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));

            mapper.Mappings.Add("M1", (r, c, o) => o.M1 = r.Field<double>(c));
            mapper.Mappings.Add("M2", (r, c, o) => o.M2 = r.Field<double>(c));
            mapper.Mappings.Add("V1", (r, c, o) => o.V1 = r.Field<double>(c));
            mapper.Mappings.Add("V2", (r, c, o) => o.V2 = r.Field<double>(c));
            mapper.Mappings.Add("Concrete", (r, c, o) => o.Concrete = r.Field<string>(c));
        }

        /// <summary>
        /// Relies on the select query joining TAB_ELEMENT_HEIGHT, so the same row carries the
        /// height columns for the Hit2Height mapper.
        /// </summary>
        internal override Hit2Resistance Map(DataRow row)
        {
            var result = base.Map(row);
            result.Height = m_context.GetPocoRepository<Hit2Height>().Map(row);
            // True for records read through a main-table repository and false for the fallback
            // twin, whose FallbackRepository is itself; reading the property here also creates the
            // fallback twin on first use.
            result.Is1_3VRdStatisfied = this.FallbackRepository != this;

            return result;
        }

        /// <summary>
        /// Builds SQL for one resistance table; insert and update queries are not supported, so Add
        /// and AddRange write their own statements.
        /// </summary>
        private class PocoQueryFactory : IPocoQueryFactory<Hit2Resistance>
        {
            private readonly String m_resistanceTableName;

            public PocoQueryFactory(bool fallBack = false)
            {
                if (fallBack)
                {
                    m_resistanceTableName = "TAB_ELEMENT_RESISTANCE_FALLBACK";
                }
                else
                {
                    m_resistanceTableName = "TAB_ELEMENT_RESISTANCE";
                }
            }

            public String ResistanceTableName
            {
                get { return m_resistanceTableName; }
            }

            /// <summary>
            /// Implicit inner join: resistance ElementID to height ID, height ElementID to bar
            /// diameter ID, bar diameter ElementID to properties ID, properties MainType to main
            /// type ID, InsulatingWidthName to insulating width Name, and resistance ConcreteID to
            /// concrete ID. Rows missing any link are dropped.
            /// </summary>
            public string GetSelectQuery()
            {
                return String.Format("SELECT * FROM TAB_CONCRETES, TAB_ELEMENT_MAINTYPE, TAB_ELEMENT_HEIGHT, TAB_ELEMENT_PROPERTIES, {0}, " +
                    "TAB_INSULATING_WIDTH, TAB_ELEMENT_BAR_DIAMETER WHERE (TAB_ELEMENT_MAINTYPE.ID=TAB_ELEMENT_PROPERTIES.MainType) AND " +
                    "(TAB_ELEMENT_PROPERTIES.InsulatingWidthName = TAB_INSULATING_WIDTH.Name) AND (TAB_ELEMENT_HEIGHT.ElementID= TAB_ELEMENT_BAR_DIAMETER.ID) AND " +
                    "(TAB_ELEMENT_BAR_DIAMETER.ElementID=TAB_ELEMENT_PROPERTIES.ID) AND ({0}.ElementID=TAB_ELEMENT_HEIGHT.ID) AND " +
                    "({0}.ConcreteID=TAB_CONCRETES.ID)", m_resistanceTableName);
            }

            /// <summary>
            /// Appends one AND clause per filter that is set; null values and empty strings add
            /// nothing, so an empty builder returns the plain join. Text values have apostrophes
            /// doubled, so a'b becomes 'a''b'.
            /// </summary>
            public string GetSelectQuery(PocoPredicateBuilder builder)
            {
                builder.ThrowIfNull("builder");

                var query = GetSelectQuery();
                var queryBuilder = new StringBuilder();

                if (!String.IsNullOrEmpty(builder.MainType))
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_MAINTYPE.MainType = '{0}')", builder.MainType.Replace("'", "''"));
                }

                if (!String.IsNullOrEmpty(builder.Prefix))
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.Prefix = '{0}')", builder.Prefix.Replace("'", "''"));
                }

                if(builder.InsulatingWidth.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = '{0}')", builder.InsulatingWidth.Value.ToString());
                }
                if (builder.TB.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.TB = {0})", builder.TB);
                }
                if (builder.SB.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.SB = {0})", builder.SB);
                }
                if (builder.CSB.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_PROPERTIES.CSB = {0})", builder.CSB);
                }
                if (builder.Length.HasValue)
                {
                    // Invariant culture keeps a decimal point in fractional values, so 12.5 stays
                    // 12.5 instead of becoming 12,5 under a German culture.
                    queryBuilder.AppendFormat(CultureInfo.InvariantCulture, " AND (TAB_ELEMENT_PROPERTIES.Length = {0})", builder.Length);
                }
                if (builder.QsD.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.QsD = {0})", builder.QsD);
                }
                if (builder.ZsD.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.ZsD = {0})", builder.ZsD);
                }
                if (builder.ExcludedHalve.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.ExcludedHalve = {0})", builder.ExcludedHalve);
                }
                if (builder.QuartersExcluded.HasValue)
                {
                    queryBuilder.AppendFormat(" AND (TAB_ELEMENT_BAR_DIAMETER.QuartersExcluded = {0})", builder.QuartersExcluded);
                }
                if(builder.Height.HasValue)
                {
                    queryBuilder.AppendFormat(CultureInfo.InvariantCulture, " AND (TAB_ELEMENT_HEIGHT.Height = {0})", builder.Height);
                }
                if (!String.IsNullOrEmpty(builder.Concrete))
                {
                    queryBuilder.AppendFormat(" AND (TAB_CONCRETES.Concrete = '{0}')", builder.Concrete.Replace("'", "''"));
                }
                if(builder.M1.HasValue)
                {
                    queryBuilder.AppendFormat(CultureInfo.InvariantCulture, " AND ({0}.M1 = {1})", m_resistanceTableName,builder.M1);
                }
                if (builder.M2.HasValue)
                {
                    queryBuilder.AppendFormat(CultureInfo.InvariantCulture, " AND ({0}.M2 = {1})", m_resistanceTableName,builder.M2);
                }
                if (builder.V1.HasValue)
                {
                    queryBuilder.AppendFormat(CultureInfo.InvariantCulture, " AND ({0}.V1 = {1})", m_resistanceTableName,builder.V1);
                }
                if (builder.V2.HasValue)
                {
                    queryBuilder.AppendFormat(CultureInfo.InvariantCulture, " AND ({0}.V2 = {1})", m_resistanceTableName,builder.V2);
                }

                return query + queryBuilder;
            }

            public string GetInsertQuery(Hit2Resistance item)
            {
                throw new NotSupportedException();
            }

            public string GetUpdateQuery(Hit2Resistance item)
            {
                throw new NotSupportedException();
            }

            /// <summary>
            /// Deletes only from this factory's table; main and fallback rows are removed through
            /// their own repositories.
            /// </summary>
            public string GetRemoveByIdQuery(int id)
            {
                return String.Format("DELETE FROM {0} WHERE ID = {1}", m_resistanceTableName, id);
            }

        }
    }
}
