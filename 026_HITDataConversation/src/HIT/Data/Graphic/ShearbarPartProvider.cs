/*
 * Loads the ordered shear reinforcement parts of a named bar through one of two query cores,
 * picked by element type: "zvx" and "zdx" read the TAB_SHEAR_PARTS_XTYPES table, and any other
 * type reads the core's default part table. Both cores share the single connection passed in. The
 * Behavior flags decide whether GetParts opens that connection before querying, closes it
 * afterwards, and whether a query failure is rethrown or turned into a null result.
 */
using HIT.Contract;
using System.Collections.Generic;
using System.Data;
using FentaVan.Extensions;

namespace HIT.Data.Graphic
{
    public sealed class ShearbarPartProvider
    {
        private readonly IDbConnection m_connection;
        private readonly ShearbarPartProviderCore m_legacyCore;
        private readonly ShearbarPartProviderCore m_xTypeCore;
        private readonly Behavior m_behavior;

        public ShearbarPartProvider(IDbConnection connection, 
                                    bool allowOpenConnection = false,
                                    bool allowCloseConnection = false,
                                    bool exceptionPassthrough = false)
            : this(connection,
                   new Behavior()
                       {
                           AllowCloseConnection = allowCloseConnection,
                           AllowOpenConnection = allowOpenConnection,
                           ExceptionPassthrough = exceptionPassthrough
                       })
        {
            // empty
        }

        public ShearbarPartProvider(IDbConnection connection, Behavior behavior)
        {
            m_connection = connection.ThrowIfNull("connection");
            m_legacyCore = new ShearbarPartProviderCore(m_connection);
            m_xTypeCore = new ShearbarPartProviderCore(m_connection, "TAB_SHEAR_PARTS_XTYPES");
            m_behavior = behavior;
        }

        public List<IShearReinforcementPart> GetParts(string hitElementType, string barName)
        {
            // ToLower makes the match case-insensitive, so "ZVX" also picks the xtype core; a null
            // type throws here, outside the try, so it escapes even without ExceptionPassthrough.
            switch (hitElementType.ToLower())
            {
                case "zvx":
                    return GetParts(m_xTypeCore, barName);
                case "zdx":
                    return GetParts(m_xTypeCore, barName);
                default:
                    return GetParts(m_legacyCore, barName);
            }
        }

        private List<IShearReinforcementPart> GetParts(ShearbarPartProviderCore core, string barName)
        {
            core.ThrowIfNull("core");
            // Null is the result whenever the query fails and errors are not passed through,
            // including an unknown bar or a bar with no parts, so callers must tell null apart
            // from a list.
            List<IShearReinforcementPart> parts = null;

            try
            {
                // Without this flag the connection must already be open when GetParts is called,
                // or the query fails.
                if (m_behavior.AllowOpenConnection)
                {
                    m_connection.OpenIfNot();
                }

                parts = core.QueryParts(barName);
            }
            catch (System.Exception)
            {
                if (m_behavior.ExceptionPassthrough)
                {
                    throw;
                }
                parts = null;
            }
            finally
            {
                // Being in finally, the close runs after success, after a swallowed error and also
                // while a rethrown error leaves the method.
                if (m_behavior.AllowCloseConnection)
                {
                    m_connection.CloseIfOpen();
                }
            }

            return parts;
        }

		/// <summary>
		/// The default value has all three flags false, so the connection is neither opened nor
		/// closed here and errors come back as null.
		/// </summary>
		public struct Behavior
		{
            private bool m_allowOpenConnection;
            private bool m_allowCloseConnection;
            private bool m_exceptionPassthrough;

            public bool AllowOpenConnection
            {
                get { return m_allowOpenConnection; }
                set { m_allowOpenConnection = value; }
            }
            public bool AllowCloseConnection
            {
                get { return m_allowCloseConnection; }
                set { m_allowCloseConnection = value; }
            }
            public bool ExceptionPassthrough
            {
                get { return m_exceptionPassthrough; }
                set { m_exceptionPassthrough = value; }
            }
		}
    }
}
