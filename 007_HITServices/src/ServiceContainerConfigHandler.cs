using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Configuration;
using System.Xml;
using FentaVan.Extensions;
using SellaVia.Common;
using SellaVia.Services;

namespace HIT.Services
{
    /// <summary>
    /// Config section handler that turns the service list into a filled container, registers an
    /// ApplicationServices wrapper over it, then finishes delayed services.
    /// </summary>
    public class ServiceContainerConfigHandler : IConfigurationSectionHandler
    {
        private readonly IConfigurationSectionHandler m_configHandler;
        private readonly ServiceContainerFactory m_containerFactory;

        public ServiceContainerConfigHandler()
        {
            m_configHandler = new ServicesConfigHandler();
            m_containerFactory = new ServiceContainerFactory();
        }

        public object Create(object parent, object configContext, XmlNode section)
        {
            // The inner handler always returns a List of ServiceReference, so this cast holds for
            // sections it parsed.
            var services = (List<ServiceReference>)m_configHandler.Create(parent, configContext, section);
            List<IDelayLoadService> delayLoadingContainer;
            // Services that fail to load are skipped inside the factory, so the container may hold
            // fewer entries than the section lists.
            var serviceContainer = m_containerFactory.GetServiceProvider(services, out delayLoadingContainer);

            // noch den eigenen APpserver als Service hinzufügen

            serviceContainer.AddService<ApplicationServices>(new ApplicationServices(serviceContainer));

            // now do the finalization for all our delay loading services since now all services up to this point are resolved

            delayLoadingContainer.ForEach(service => service.OnContainerLoadFinished(serviceContainer));

            // Delayed services run only after the ApplicationServices entry is added, so they can
            // resolve it as well.
            return serviceContainer;
        }
    }
}
