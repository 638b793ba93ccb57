/*
 * Turns rows from the HIT element tables into Hit2Resistance objects and writes resistance rows
 * back. Reading goes two ways: enumeration maps the first table of a lazily fetched DataSet, and
 * the FindStored methods run joined SELECTs on the provider's connection. Each returned object is
 * rebuilt from one joined row through a chain: resistance, height, diameter, then properties.
 * AddHit2Resistance resolves the concrete and the stored height first, then inserts the row, then
 * reads back the new ID. Every database step goes through TryExecute, which opens the shared
 * connection and closes it again afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using FentaVan.Extensions;
using HIT.Contract;
using HIT.Data.Elements;
using HIT.Data.Elements.Poco;

namespace HIT.Data.Conversation
{
    public class ElementDataContext : IEnumerable<Hit2Resistance>
    {
        private readonly IHit2DatasetProvider m_datasetProvider;

        public ElementDataContext(IHit2DatasetProvider datasetProvider)
        {
            m_datasetProvider = datasetProvider.ThrowIfNull("datasetProvider");

            // The lambda captures the constructor argument, so the DataSet is requested only when
            // Source is first read, and then only once for the life of this context.
            m_source = new Lazy<DataSet>(() => datasetProvider.GetDataSet());

            m_propertiesMapper = new DataRowMapper<Hit2Properties>();
            // Most columns are registered under both the table-qualified and the bare name. This
            // lets the same mapper take rows from the enumerated DataSet and rows from the joined
            // SELECTs below, whichever naming they carry.
            m_propertiesMapper.Mappings.Add("TAB_ELEMENT_PROPERTIES.Id", (r, c, o) => o.Id = r.Field<int>(c));
            m_propertiesMapper.Mappings.Add("Id", (r, c, o) => o.Id = r.Field<int>(c));
            m_propertiesMapper.Mappings.Add("TAB_ELEMENT_PROPERTIES.Prefix", (r, c, o) => o.Prefix = r.Field<string>(c));
            m_propertiesMapper.Mappings.Add("Prefix", (r, c, o) => o.Prefix = r.Field<string>(c));
            // The width is stored as a double and truncated to int before the enum cast, so 80.0
            // becomes 80 and 80.9 would also become 80.
            m_propertiesMapper.Mappings.Add("TAB_INSULATING_WIDTH.Width", (r, c, o) => o.InsulatingWidth = (EInsulatingWidth)(int)r.Field<double>(c));
            m_propertiesMapper.Mappings.Add("Width", (r, c, o) => o.InsulatingWidth = (EInsulatingWidth)(int)r.Field<double>(c));
            m_propertiesMapper.Mappings.Add("TAB_ELEMENT_MAINTYPE.MainType", (r, c, o) => o.MainType = r.Field<string>(c));
            m_propertiesMapper.Mappings.Add("MainType", (r, c, o) => o.MainType = r.Field<string>(c));
            m_propertiesMapper.Mappings.Add("TB", (r, c, o) => o.TB = r.Field<int>(c));
            m_propertiesMapper.Mappings.Add("SB", (r, c, o) => o.SB = r.Field<int>(c));
            m_propertiesMapper.Mappings.Add("CSB", (r, c, o) => o.CSB = r.Field<int>(c));
            m_propertiesMapper.Mappings.Add("Length", (r, c, o) => o.Length = r.Field<double>(c));

            // Diameter rows carry an ElementID that points at a properties row, which is what the
            // joins in FindStoredDiameter and FindStoredHeight match on.
            m_diameterMapper = new DataRowMapper<Hit2Diameter>();
            m_diameterMapper.Mappings.Add("TAB_ELEMENT_BAR_DIAMETER.Id", (r, c, o) => o.Id = r.Field<int>(c));
            m_diameterMapper.Mappings.Add("Id", (r, c, o) => o.Id = r.Field<int>(c));
            m_diameterMapper.Mappings.Add("TAB_ELEMENT_BAR_DIAMETER.ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
            m_diameterMapper.Mappings.Add("ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
            m_diameterMapper.Mappings.Add("QsD", (r, c, o) => o.QsD = r.Field<int>(c));
            m_diameterMapper.Mappings.Add("ZsD", (r, c, o) => o.ZsD = r.Field<int>(c));
            m_diameterMapper.Mappings.Add("ExcludedHalve", (r, c, o) => o.ExcludedHalve = r.Field<bool>(c));
            m_diameterMapper.Mappings.Add("QuartersExcluded", (r, c, o) => o.QuartersExcluded = r.Field<bool>(c));

            // Height rows carry an ElementID that points at a diameter row; AddHit2Resistance uses
            // the height's Id as the resistance's ElementId.
            m_heightMapper = new DataRowMapper<Hit2Height>();
            m_heightMapper.Mappings.Add("TAB_ELEMENT_HEIGHT.Id", (r, c, o) => o.Id = r.Field<int>(c));
            m_heightMapper.Mappings.Add("Id", (r, c, o) => o.Id = r.Field<int>(c));
            m_heightMapper.Mappings.Add("TAB_ELEMENT_HEIGHT.ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
            m_heightMapper.Mappings.Add("ElementID", (r, c, o) => o.ElementId = r.Field<int>(c));
            m_heightMapper.Mappings.Add("Height", (r, c, o) => o.Height = r.Field<double>(c));
        }

        private readonly Lazy<DataSet> m_source;
        private readonly DataRowMapper<Hit2Properties> m_propertiesMapper;
        private readonly DataRowMapper<Hit2Diameter> m_diameterMapper;
        private readonly DataRowMapper<Hit2Height> m_heightMapper;

        protected DataSet Source { get { return m_source.Value; } }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }

        /// <summary>
        /// The Select is deferred, so each row is converted only as the caller advances the
        /// enumerator. Reading Source here is what triggers the first load of the DataSet.
        /// </summary>
        public IEnumerator<Hit2Resistance> GetEnumerator()
        {
            // Rows are read with fqtn set to true, so ID and ElementID come from the
            // table-qualified column names.
            var convertedRows = Source.Tables[0].Select().Select(row => this.CreateHit2Resistance(row, true));
            return convertedRows.GetEnumerator();
        }

        [Obsolete("Mapping mit DataRowMapper durchführen")]
        public Hit2Resistance CreateHit2Resistance(DataRow row, bool fqtn = false)
        {
            var hit2Resistance = new Hit2Resistance();
            hit2Resistance.Id = row.Field<int>(fqtn ? "TAB_ELEMENT_RESISTANCE.ID" : "ID");
            hit2Resistance.ElementId = row.Field<int>(fqtn ? "TAB_ELEMENT_RESISTANCE.ElementID" : "ElementID");
            hit2Resistance.Height = CreateHit2Height(row);
            hit2Resistance.M1 = row.Field<double>("M1");
            hit2Resistance.M2 = row.Field<double>("M2");
            hit2Resistance.V1 = row.Field<double>("V1");
            hit2Resistance.V2 = row.Field<double>("V2");
            hit2Resistance.Concrete = row.Field<string>("Concrete");
            return hit2Resistance;
        }

        [Obsolete("Mapping mit DataRowMapper durchführen")]
        public Hit2Height CreateHit2Height(DataRow row)
        {
            var hit2Height = m_heightMapper.Create(row);
            hit2Height.Diameter = CreateHit2Diameter(row);
            return hit2Height;
        }

        [Obsolete("Mapping mit DataRowMapper durchführen")]
        public Hit2Diameter CreateHit2Diameter(DataRow row)
        {
            var hit2Diameter = m_diameterMapper.Create(row);
            hit2Diameter.Properties = m_propertiesMapper.Create(row);
            return hit2Diameter;
        }

        /// <summary>
        /// Each id gets its own DELETE, and the rows affected are summed. If a command throws,
        /// TryExecute swallows the exception and the count covers only the deletes that finished
        /// before it. An empty array returns 0.
        /// </summary>
        public int RemoveHit2Resistance(params int[] ids)
        {
            var removed = 0;
            // The bool from TryExecute is not used; the caller only receives the summed count.
            TryExecute(connection =>
            {
                for (var i = 0; i < ids.Length; i++)
                {
                    var deleteCommand = m_datasetProvider.Connection.CreateCommand();
                    deleteCommand.CommandText = string.Format("DELETE FROM TAB_ELEMENT_RESISTANCE WHERE ID = {0}", ids[i]);
                    removed += deleteCommand.ExecuteNonQuery();
                }

                return removed > 0;
            }, ids, "RemoveHit2Resistance");
            return removed;
        }

        /// <summary>
        /// The method changes the argument: it may replace Height with the stored copy, and it sets
        /// ElementId and then Id. It returns true only once an Id has been read back.
        /// </summary>
        public bool AddHit2Resistance(Hit2Resistance resistance)
        {
            if (resistance.Id.HasValue) throw new ArgumentException("Der Parameter darf keine Id haben");

            // Filled inside the first lambda and used later when the INSERT text is built.
            int? concreteId = null;

            var success = TryExecute(connection =>
            {
                var selectCommand = connection.CreateCommand();
                selectCommand.CommandText = "SELECT * FROM TAB_CONCRETES WHERE Concrete = @concrete";
                var concreteParameter = selectCommand.CreateParameter();
                concreteParameter.ParameterName = "@concrete";
                // A null Concrete is sent as an empty string rather than as a null parameter.
                concreteParameter.Value = (object)resistance.Concrete ?? string.Empty;
                selectCommand.Parameters.Add(concreteParameter);

                var sourceTable = selectCommand.ExecuteReader().ToDataTable();
                if (sourceTable.Rows.Count > 0)
                {
                    concreteId = sourceTable.Rows[0].Field<int>("ID");
                }

                // Success needs exactly one matching concrete. Zero rows, several rows, or an
                // exception during the query all lead to the ArgumentException below.
                return sourceTable.Rows.Count == 1;
            }, resistance.Concrete, "AddHit2Resistance");


            if (!success) throw new ArgumentException("Schlechter Beton");
            if (resistance.Height == null) throw new ArgumentException("Schlechte Höhe");
            // A height without an Id is matched against the database by value. A height that
            // already has an Id is trusted as given and used directly as the ElementId.
            if (!resistance.Height.Id.HasValue)
            {
                resistance.Height = this.FindStoredHeight(resistance.Height);
                if (resistance.Height == null)
                {
                    throw new InvalidOperationException("Kann keine Höhe aus der Datenbank ermitteln");
                }
                else resistance.ElementId = resistance.Height.Id.Value;
            }
            else resistance.ElementId = resistance.Height.Id.Value;

            // This runs after all lookups have finished, because TryExecute closes the connection
            // when it returns, so each step gets its own open and close.
            var inserted = TryExecute(connection =>
            {
                var insertCommand = connection.CreateCommand();

                // InvariantCulture makes sure the doubles are formatted with a dot as the decimal
                // separator, whatever the current culture is.
                insertCommand.CommandText = string.Format(CultureInfo.InvariantCulture,
                    "INSERT INTO TAB_ELEMENT_RESISTANCE(ElementID, ConcreteID, M1, M2, V1, V2)VALUES({0}, '{1}', {2}, {3}, {4}, {5})",
                    resistance.ElementId,
                    concreteId,
                    resistance.M1,
                    resistance.M2,
                    resistance.V1,
                    resistance.V2);

                return insertCommand.ExecuteNonQuery() > 0;
            }, "Insert", "AddHit2Resistance");

            // The ID is read back only if the insert affected at least one row. Otherwise Id stays
            // null and the method returns false.
            if (inserted)
            {
                TryExecute(connection =>
                {
                    var selectCommand = connection.CreateCommand();
                    selectCommand.CommandText = string.Format("SELECT MAX(ID) FROM TAB_ELEMENT_RESISTANCE", resistance.Concrete);
                    var sourceTable = selectCommand.ExecuteReader().ToDataTable();
                    if (sourceTable.Rows.Count > 0)
                    {
                        // The single value of MAX(ID) is read by column index because the result
                        // column has no name.
                        resistance.Id = sourceTable.Rows[0].Field<int>(0);
                    }

                    return sourceTable.Rows.Count == 1;
                }, "Set ID", "AddHit2Resistance");
            }

            return resistance.Id.HasValue;
        }

        /// <summary>
        /// The diameter is resolved before the height query runs, so its TryExecute has already
        /// closed the connection when this one opens it. The method throws if no diameter is found
        /// and returns null if the join returns no rows.
        /// </summary>
        public Hit2Height FindStoredHeight(Hit2Height template)
        {
            var diameter = this.FindStoredDiameter(template.Diameter);
            if (diameter == null)
            {
                throw new InvalidOperationException("Kann keinen Durchmesser aus der Datenbank ermitteln");
            }

            var heights = new List<Hit2Height>();


            var success = TryExecute(connection =>
            {
                var selectCommand = connection.CreateCommand();
                // This loads every joined height row and does no filtering in SQL; all matching is
                // done in memory afterwards.
                selectCommand.CommandText = @"SELECT * FROM
	            TAB_ELEMENT_HEIGHT,
	            TAB_ELEMENT_BAR_DIAMETER,
	            TAB_ELEMENT_PROPERTIES,
	            TAB_ELEMENT_MAINTYPE,
	            TAB_INSULATING_WIDTH
                WHERE
	            (TAB_ELEMENT_PROPERTIES.MainType = TAB_ELEMENT_MAINTYPE.ID)
	            AND
	            (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = TAB_INSULATING_WIDTH.Name)
	            AND
	            (TAB_ELEMENT_BAR_DIAMETER.ElementId = TAB_ELEMENT_PROPERTIES.ID)
	            AND
	            (TAB_ELEMENT_HEIGHT.ElementId = TAB_ELEMENT_BAR_DIAMETER.ID)";

                var sourceTable = selectCommand.ExecuteReader().ToDataTable();
                foreach (DataRow row in sourceTable.Rows)
                {
                    heights.Add(this.CreateHit2Height(row));
                }

                return sourceTable.Rows.Count > 0;
            }, template, "FindStoredHeight");

            if (success)
            {
                // The height is compared with exact double equality, and the diameter only by Id.
                // SingleOrDefault runs outside TryExecute, so two matches throw
                // InvalidOperationException to the caller instead of returning false.
                return heights.Where(height => height.Height == template.Height).Where(height => height.Diameter.Id == diameter.Id).SingleOrDefault();
            }

            return null;
        }

        /// <summary>
        /// Works like FindStoredHeight one level down: it resolves the properties first, throws if
        /// none are found, and then matches among all the joined diameter rows.
        /// </summary>
        public Hit2Diameter FindStoredDiameter(Hit2Diameter template)
        {
            var properties = this.FindStoredProperties(template.Properties);
            if (properties == null)
            {
                throw new InvalidOperationException("Kann keinen Produktmerkmale aus der Datenbank ermitteln");
            }

            var diameterCompare = new Func<Hit2Diameter, Hit2Diameter, bool>((d1, d2) =>
            {
                // ToLower makes the main-type check case-insensitive, so "MV" and "mv" both
                // compare only ZsD. Any other main type throws, but only once the comparison runs,
                // which means only when the query returned rows.
                switch (template.Properties.MainType.ToLower())
                {
                    case "mv":
                        return d1.ZsD == d2.ZsD;
                    default:
                        throw new ArgumentException("Unbekannter Haupttyp");
                }
            });

            var diameters = new List<Hit2Diameter>();

            var success = TryExecute(connection =>
            {
                var selectCommand = connection.CreateCommand();
                selectCommand.CommandText = @"SELECT * FROM
	            TAB_ELEMENT_BAR_DIAMETER,
	            TAB_ELEMENT_PROPERTIES,
	            TAB_ELEMENT_MAINTYPE,
	            TAB_INSULATING_WIDTH
                WHERE
	            (TAB_ELEMENT_PROPERTIES.MainType = TAB_ELEMENT_MAINTYPE.ID)
	            AND
	            (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = TAB_INSULATING_WIDTH.Name)
	            AND
	            (TAB_ELEMENT_BAR_DIAMETER.ElementId = TAB_ELEMENT_PROPERTIES.ID)";

                var sourceTable = selectCommand.ExecuteReader().ToDataTable();
                foreach (DataRow row in sourceTable.Rows)
                {
                    diameters.Add(this.CreateHit2Diameter(row));
                }

                return sourceTable.Rows.Count > 0;
            }, template, "FindStoredDiameter");

            if (success)
            {
                // The comparer runs before the properties filter, so an unsupported main type
                // throws even for diameters that belong to other properties.
                return diameters.Where(diameter => diameterCompare(diameter, template)).Where(diameter => diameter.Properties.Id == properties.Id).SingleOrDefault();
            }

            return null;
        }

        /// <summary>
        /// This is the root of the lookup chain. It loads all properties rows joined with main type
        /// and insulating width, and picks the one that ValueComparer reports equal to the
        /// template.
        /// </summary>
        public Hit2Properties FindStoredProperties(Hit2Properties template)
        {
            var properties = new List<Hit2Properties>();
            var success = TryExecute(connection =>
            {
                var selectCommand = connection.CreateCommand();
                selectCommand.CommandText = @"SELECT * FROM TAB_ELEMENT_PROPERTIES, TAB_ELEMENT_MAINTYPE, TAB_INSULATING_WIDTH WHERE (TAB_ELEMENT_PROPERTIES.MainType = TAB_ELEMENT_MAINTYPE.ID) AND (TAB_ELEMENT_PROPERTIES.InsulatingWidthName = TAB_INSULATING_WIDTH.Name)";

                var sourceTable = selectCommand.ExecuteReader().ToDataTable();
                foreach (DataRow row in sourceTable.Rows)
                {
                    properties.Add(m_propertiesMapper.Create(row));
                }

                return sourceTable.Rows.Count > 0;
            }, template, "FindStoredProperties");

            if (success)
            {
                // SingleOrDefault returns null when nothing matches and throws when more than one
                // row is equal by value.
                return properties.Cast<Hit2Properties>().Where(property => Hit2Properties.ValueComparer.Equals(property, template)).SingleOrDefault();
            }

            return null;
        }

        /// <summary>
        /// Gibt false wenn beim Ausführen eine Exception aufgetreten ist
        /// </summary>
        private bool TryExecute(Func<DbConnection, bool> action, object errorInfo = null, string errorInfoCategory = "")
        {
            // Every call opens the provider's connection only if it is not already open, and the
            // finally block closes it again. Because of this, one TryExecute must not be started
            // from inside another's action.
            try
            {
                m_datasetProvider.Connection.OpenIfNot();
                var success = action(m_datasetProvider.Connection);
                Trace.WriteLineIf(!success, string.Format("TryExecute failed: Info = {0}", errorInfo), errorInfoCategory);
                return success;
            }
            catch (Exception ex)
            {
                // Any exception is reduced to a trace line and a false result, so callers cannot
                // tell a failed query from an empty result.
                Trace.WriteLine(ex.Message);
                var success = false;
                Trace.WriteLineIf(!success, string.Format("TryExecute failed: Info = {0}", errorInfo), errorInfoCategory);
                return success;
            }
            finally
            {
                m_datasetProvider.Connection.CloseIfOpen();
            }
        }
    }
}
