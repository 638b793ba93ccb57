/*
 * Keeps a table of per-column actions, keyed by column name without regard to case, that copy
 * values from a DataRow into a T, and creates empty T instances through the parameterless
 * constructor the type constraint requires.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace HIT.Data.Conversation
{
    internal abstract class AbstractDataMapper<T> where T : new()
    {
        private readonly Dictionary<string, Action<DataRow, string, T>> m_mappingDictionary;

        public AbstractDataMapper()
        {
            // OrdinalIgnoreCase makes "ID" and "id" the same key, so adding both through
            // Mappings.Add throws, and the indexer overwrites instead.
            m_mappingDictionary = new Dictionary<string, Action<DataRow, string, T>>(StringComparer.OrdinalIgnoreCase);
        }

		/// <summary>
        /// Specifies the mapping from DataRow columns to T properties.
		/// </summary>
        public IDictionary<string, Action<DataRow, string, T>> Mappings { get { return m_mappingDictionary; } }

        public T Create()
        {
            return new T();
        }
    }
}
