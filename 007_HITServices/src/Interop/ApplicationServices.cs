/*
 * Exposes an IServiceContainer through the modifiable IApplicationServices interface, forwarding
 * adds, removals and lookups to it. The constructor also records, for each configured reference,
 * the key type and the service the container held for it at that moment.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel.Design;
using FentaVan.Extensions;
using SellaVia.Common;

namespace HIT.Services.Interop
{
    internal sealed class ApplicationServices : IApplicationServices, IServiceProvider
    {
        private readonly IServiceContainer m_container;
        private readonly Hashtable m_hashTable;

        public ApplicationServices(IServiceContainer container, List<ServiceReference> references)
        {
            m_container = container.ThrowIfNull(nameof(container));
            references.ThrowIfNull(nameof(references));

            m_hashTable = new Hashtable();

            foreach (var reference in references)
            {
                // Type.GetType returns null for an unresolvable name, and Hashtable.Add throws on
                // a null or duplicate key. Each reference therefore needs a distinct, resolvable
                // key type; services skipped during loading are stored with a null value.
                m_hashTable.Add(Type.GetType(reference.KeyTypename), container.GetService(Type.GetType(reference.KeyTypename)));
            }
        }

        object IServiceProvider.GetService(Type serviceType)
        {
            return m_container.GetService(serviceType);
        }

        public void AddService(IService service)
        {
            service.ThrowIfNull(nameof(service));

            // Registered under the concrete runtime type, so a lookup by an interface it
            // implements will not find it.
            m_container.AddService(service.GetType(), service);
        }

        public void AddService(Type serviceType)
        {
            // The type needs a public parameterless constructor; the new instance is registered
            // under that same type.
            m_container.AddService(serviceType, Activator.CreateInstance(serviceType));
        }

        /// <summary>
        ///     Return the service instance corresponding to the given Type, or null if there is not such a service.
        /// </summary>
        /// <param name="serviceType"></param>
        /// <returns></returns>
        public IService GetService(Type serviceType)
        {
            // A registered object that is not an IService makes this cast throw; an absent one
            // gives null.
            return (IService)m_container.GetService(serviceType);
        }

        public void RemoveService(Type serviceType)
        {
            m_container.RemoveService(serviceType);
        }
    }
}
