/*
 * Parses one service element of the services configuration into the assembly, implementation type,
 * key type and extra type names that the loader needs. createServiceReference chooses by node
 * name, and FromConfigSection reads the attributes and the optional AdditionalRegistrations child.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace HIT.Services
{
    /// <summary>
    ///     Host class for necessary parameters to instanciated a service later
    /// </summary>
    internal class ServiceReference
    {
        protected string m_id = string.Empty;
        protected string m_description = string.Empty;
        protected string m_keyTypename = string.Empty;
        protected string m_assemblyName = string.Empty;
        protected string m_implementationTypename = string.Empty;
        /// <summary>
        /// Default when the attribute is absent: runtime level 0.
        /// </summary>
        protected int m_maxRuntimeLevel = 0;
        /// <summary>
        /// Default when the attribute is absent: the service is loaded in batch mode too.
        /// </summary>
        protected bool m_batch = true;

        protected internal string Description
        {
            get { return m_description; }
        }

        protected internal string KeyTypename
        {
            get { return m_keyTypename; }
        }

        /// <summary>
        /// Null when the configuration has no AdditionalRegistrations element, and empty when that
        /// element has no child elements.
        /// </summary>
        protected internal List<string> AdditionalRegistrations { get; private set; }

        protected internal string AssemblyName
        {
            get { return m_assemblyName; }
        }

        protected internal string ImplementationTypename
        {
            get { return m_implementationTypename; }
        }

        protected internal bool Batch
        {
            get { return m_batch; }
        }

        protected internal int MaximalRuntimeLevel
        {
            get { return m_maxRuntimeLevel; }
        }

        internal static ServiceReference createServiceReference(XmlNode node)
        {
            ServiceReference reference = null;
            // The name is lowercased, so "Service" and "SERVICE" also match. Comments give null,
            // and any other node, such as a text node, throws.
            switch (node.Name.ToLower())
            {
                case "service":
                    reference = new ServiceReference();
                    break;
                case "#comment":
                    break;
                default:
                    throw new ApplicationException("Invalid reference type reference: " + node.Name);
            }

            if (reference != null)
            {
                reference.FromConfigSection(node);
            }

            return reference;
        }

        internal virtual void FromConfigSection(XmlNode node)
        {
            XmlAttribute attr = null;


            attr = node.Attributes["id"];
            if (attr != null)
            {
                m_id = attr.Value;
            }

            attr = node.Attributes["description"];
            if (attr != null)
            {
                m_description = attr.Value;
            }

            attr = node.Attributes["batch"];
            if (attr != null)
            {
                // Convert.ToBoolean accepts only "true" or "false" in any letter case and throws
                // FormatException otherwise.
                m_batch = System.Convert.ToBoolean(attr.Value);
            }

            attr = node.Attributes["maxRunTimeLevel"];
            if (attr != null)
            {
                // On a non-number, TryParse sets the level to 0 instead of throwing: "two" gives
                // 0.
                int.TryParse(attr.Value, out m_maxRuntimeLevel);
            }

            // These three attributes are required: if one is missing the indexer returns null, and
            // reading Value throws NullReferenceException.
            m_keyTypename = node.Attributes["type"].Value;

            m_assemblyName = node.Attributes["assembly"].Value;

            m_implementationTypename = node.Attributes["implementationType"].Value;

            var nodeRegistrations = node["AdditionalRegistrations"];

            if (nodeRegistrations != null)
            {
                AdditionalRegistrations = new List<string>();

                foreach (XmlNode nodeParameter in nodeRegistrations.ChildNodes)
                {
                    // Every child element adds its inner text as a type name; comments and
                    // whitespace are skipped.
                    if (nodeParameter.NodeType != XmlNodeType.Element)
                    {
                        continue;
                    }
                    AdditionalRegistrations.Add(nodeParameter.InnerText);
                }
            }
        }
    }
}
