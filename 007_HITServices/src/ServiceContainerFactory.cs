using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Configuration;
using System.Reflection;
using SellaVia.Common;
using SellaVia.Services;

namespace HIT.Services
{
    /// <summary>
    /// Builds an IServiceContainer from service references, creating each through its
    /// IServiceFactory type.
    /// </summary>
    internal class ServiceContainerFactory
    {
        public ServiceContainerFactory()
        {
            // analzye the startup arguemtns

            var arguments = Environment.GetCommandLineArgs();

            if (arguments.Length > 1)
            {
                // Batch mode is on when the first argument after the executable contains "BATCH"
                // in any case, e.g. "/batch" or "RunBatch".
                IsBatchModus = arguments[1].ToUpper().Contains("BATCH");
            }
        }

        public bool IsBatchModus { get; set; }

        public List<ServiceReference> GetDefaultServiceReferenceList()
        {
            // Null when the "Services" section is absent or not produced as this list type;
            // GetServiceProvider then throws ArgumentNullException.
            return ConfigurationManager.GetSection("Services") as List<ServiceReference>;
        }

        /// <summary>
        ///     Erzeugt den Service Container. Der dann mit den aufgeführten Diensten gefüllt wird
        /// </summary>
        /// <param name="services">Liste von Service Implementierungs Referenzen die als Services geladen werden sollen</param>
        /// <returns>Service Container</returns>
        public IServiceContainer GetServiceProvider(List<ServiceReference> services, out List<IDelayLoadService> delayLoadingContainer)
        {
            if (services == null)
            {
                throw new ArgumentNullException(nameof(services));
            }

            IServiceContainer serviceContainer = new ServiceContainer();

            delayLoadingContainer = new List<IDelayLoadService>();

            // One failing reference is logged and skipped so the remaining services still load.
            for (var i = 0; i < services.Count; i++)
            {
                // Reset per entry so the log line names the type of the reference that failed.
                var factoryType = string.Empty;

                try
                {
                    // im Batchmodus dürfen nur die alsBatch gekennzeichneten Dienste geladen werden.
                    // Die default-Einstellung ist <Batch>True</Batch>

                    if (IsBatchModus && !services[i].Batch)
                    {
                        // In batch mode, references marked batch="false" are left out entirely,
                        // including their extra registrations.
                        continue;
                    }

                    // The out parameter is set before anything that can throw, so the catch can
                    // report the type.
                    LoadService(services[i], serviceContainer, delayLoadingContainer, out factoryType);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message + " by Type " + factoryType);
                }
            }

            return serviceContainer;
        }

        private void LoadService(ServiceReference reference,
                                 IServiceContainer services,
                                 List<IDelayLoadService> delayLoadingContainer,
                                 out string factoryType)
        {
            factoryType = string.Empty;

            if (reference == null)
            {
                throw new ArgumentNullException("Service reference is null.");
            }

            factoryType = reference.ImplementationTypename;

            // Assembly.Load throws on an unknown assembly name; GetType returns null for an
            // unknown type, which the inner LoadService turns into ArgumentNullException.
            var service = LoadService(Assembly.Load(reference.AssemblyName).GetType(reference.ImplementationTypename));

            // Type.GetType needs an assembly-qualified name unless the type lives in mscorlib or
            // the calling assembly; otherwise it returns null.
            var serviceType = Type.GetType(reference.KeyTypename);

            // A null service, from a failing factory, registers nothing and raises no error.
            if (service != null)
            {
                // Recorded before registration so OnContainerLoadFinished can be called once every
                // service is in the container.
                if (typeof(IDelayLoadService).IsAssignableFrom(service.GetType()))
                {
                    // add to container for later container has been filled up
                    delayLoadingContainer.Add((IDelayLoadService)service);
                }

                // ServiceContainer throws if the type is already registered, so a duplicate key
                // ends loading for this reference.
                services.AddService(serviceType, service);

                // jetzt noch die weiteren Referenzen dieses Dienstes vermerken.

                if (reference.AdditionalRegistrations != null)
                {
                    // The same instance is registered under every extra name; a duplicate here
                    // stops the remaining extra names.
                    reference.AdditionalRegistrations.ForEach(ar =>
                        {
                            serviceType = Type.GetType(ar);
                            services.AddService(serviceType, service);
                        });
                }
            }
        }

        /// <summary>
        ///     Is used from GetServiceProvider to create a service object instance by the concreat ApplicationServices which
        ///     starts this Sequence
        ///     In fact this is a Template Method Pattern.
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private IService LoadService(Type type)
        {
            if (type == null)
            {
                throw new ArgumentNullException("Type is null.");
            }

            var typeExceptionMessage = type.FullName;

            try
            {
                // Factory exceptions are logged and swallowed here, so the caller sees null rather
                // than an exception.
                typeExceptionMessage = type.FullName;

                // creation ist done by Factory 
                // factory must implement IServiceFactory

                return (Activator.CreateInstance(type) as IServiceFactory).CreateService();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message + " by Type " + typeExceptionMessage);
                return null;
            }
        }
    }
}
