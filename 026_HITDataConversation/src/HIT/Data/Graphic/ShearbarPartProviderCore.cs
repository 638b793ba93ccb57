/*
 * Reads a bar's parts in two queries: it finds the bar row by name in TAB_SHEAR_REINFORCEMENTS,
 * then selects every row of the configured part table that carries that bar's ID, in Position
 * order. Each part row becomes either an arc part or a straight length part. A missing bar or a
 * bar without any part rows raises an exception instead of yielding an empty list.
 */
using HIT.Contract;
using System;
using System.Collections.Generic;
using System.Data;
using FentaVan.Extensions;

namespace HIT.Data.Graphic
{
    internal sealed class ShearbarPartProviderCore
    {
        private readonly IDbConnection m_connection;
        private readonly string m_partTableName = string.Empty;

        public ShearbarPartProviderCore(IDbConnection connection, string partTableName = "TAB_SHEAR_PARTS")
        {
            // A blank or whitespace-only name is rejected as well as null, all with
            // ArgumentNullException.
            if(string.IsNullOrWhiteSpace(partTableName))
            {
                throw new ArgumentNullException("partTableName");
            }

            m_connection = connection.ThrowIfNull("connection");
            m_partTableName = partTableName;
        }

        internal List<IShearReinforcementPart> QueryParts(string barName)
        {
            IDbCommand cmdGetBowType = m_connection.CreateCommand();
            cmdGetBowType.CommandText = "SELECT * FROM TAB_SHEAR_REINFORCEMENTS WHERE Name = @name";
            IDbDataParameter nameParameter = cmdGetBowType.CreateParameter();
            nameParameter.ParameterName = "@name";
            // A null bar name is sent as an empty string, so it only finds a bar whose Name is
            // empty.
            nameParameter.Value = barName ?? string.Empty;
            cmdGetBowType.Parameters.Add(nameParameter);
            using (IDataReader barReader = cmdGetBowType.ExecuteReader())
            {
                // Only the first matching bar row is used; further rows with the same name are
                // ignored.
                if (barReader.Read())
                {
                    IDbCommand cmdGetBows = m_connection.CreateCommand();
                    // The table name and the bar's ID value are written into the SQL text, not
                    // passed as parameters; the square brackets quote the Position column, and
                    // this ordering is the order the returned list keeps.
                    cmdGetBows.CommandText = string.Format("SELECT * FROM {0} WHERE ShearReinforcementID = {1} ORDER BY [Position]", m_partTableName, barReader["ID"]);

                    using (IDataReader partReader = cmdGetBows.ExecuteReader())
                    {
                        // This Read consumes the first row, which is why the loop below is
                        // do/while: it handles that row before reading the next, where a plain
                        // while loop would skip it.
                        if (!partReader.Read())
                        {
                            throw new Exception(string.Format("Keine Teilstücke für Stab \"{0}\" in {1} definiert.", barName, m_partTableName));
                        }

                        List<IShearReinforcementPart> list = new List<IShearReinforcementPart>();
                        do
                        {
                            // A Length of exactly 0 marks an arc row: Length 0 builds an arc from
                            // ArcStart, ArcEnd, ArcMx, ArcMy and ArcRadius, while Length 12.5
                            // builds a straight part of 12.5 with its LengthRotation; each cast
                            // needs the column to hold a double or bool, or it throws
                            // InvalidCastException.
                            if ((double)partReader["Length"] == 0)
                            {
                                list.Add(new ShearReinforcementPartArc((double)partReader["ArcStart"],
                                                                       (double)partReader["ArcEnd"],
                                                                       (double)partReader["ArcMx"],
                                                                       (double)partReader["ArcMy"],
                                                                       (double)partReader["ArcRadius"],
                                                                       (bool)partReader["IsStainlessSteel"]));
                            }
                            else
                            {
                                list.Add(new ShearReinforcementPartLength((double)partReader["Length"],
                                                                          (double)partReader["LengthRotation"],
                                                                          (bool)partReader["IsStainlessSteel"]));
                            }
                        }
                        while (partReader.Read());

                        return list;
                    }
                }
                else
                {
                    throw new Exception(string.Format("Stab \"{0}\" nicht in TAB_SHEAR_REINFORCEMENTS gefunden.", barName));
                }
            }
        }
    }
}
