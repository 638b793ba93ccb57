/*
 * Turns the children of the services configuration section into a list of ServiceReference objects
 * in document order, which is the order in which the loader processes them.
 */
using System.Collections.Generic;
using System.Configuration;
using System.Xml;

namespace HIT.Services
{
    public class ServicesConfigHandler : IConfigurationSectionHandler
    {
        public object Create(object parent, object configContext, XmlNode section)
        {
            // jeder kindknoten ist eine Dienstreferenz, die eine "ServiceReference" auflösen soll
            List<ServiceReference> services = new List<ServiceReference>();

            foreach (XmlNode serviceNode in section.ChildNodes)
            {
                // Comment nodes return null and are left out; an unknown element throws and aborts
                // the whole section.
                var reference = ServiceReference.createServiceReference(serviceNode);
                if (reference != null)
                {
                    services.Add(reference);
                }
            }

            return services;
        }
    }
}
