/*
 * Provides a process-wide service locator. The singleton is created lazily: it reads the service
 * references from configuration, has the container factory build and fill a service container, and
 * registers itself and an interop wrapper in that container. It then lets each delay-loading
 * service finish against the filled container. BeginLoad must run before EndLoad, because EndLoad
 * walks the delay-load list that BeginLoad stores and then clears it. Every lookup goes through
 * m_serviceContainer, which Dispose clears. CreateNewRuntime builds a further, separately loaded
 * instance one runtime level higher that shares only the container factory.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Threading;
using FentaVan.Extensions;
using SellaVia.Common;
using SellaVia.Services;
using HIT.Contract;

namespace HIT.Services
{
    public class ApplicationServices : HIT.Contract.IApplicationService, IApplicationServices, SellaVia.Services.IApplicationService, IServiceProvider
    {
        #region statics und singleton

        /// <summary>
        /// Volatile so that the unlocked first null check in Instance sees a fully constructed
        /// object published by another thread.
        /// </summary>
        private static volatile ApplicationServices m_singleton;
        private static readonly object m_lock = new object();

        /// <summary>
        /// An unnamed mutex, so it only serialises threads of this process; Instance holds it
        /// around the whole lazy creation, in addition to m_lock.
        /// </summary>
        private static Mutex m_mutex = new Mutex();
        /// <summary>
        /// The highest level CreateNewRuntime may reach; with 1, the singleton at level 0 can
        /// create one child runtime and that child can create none.
        /// </summary>
        private static readonly int m_maxRuntimeLevel = 1;

        #endregion


        #region private member

        private ServiceContainerFactory m_containerFactory;

        /// <summary>
        /// Services implementing IDelayLoadService, collected by BeginLoad; EndLoad finishes them
        /// and then sets this to null.
        /// </summary>
        private List<IDelayLoadService> m_delayLoadingContainer;

        private IServiceProvider m_serviceContainer;
        private bool isBatchModus;

        #endregion

        #region construction


        /// <summary>
        /// No loading happens here; callers must run BeginLoad and then EndLoad, as Instance and
        /// CreateNewRuntime do.
        /// </summary>
        private ApplicationServices(int runtimeLevel, ServiceContainerFactory containerFactory)
        {
            m_containerFactory = containerFactory;
            CurrentRuntime = runtimeLevel;

            //  analyze startup args
            var arguments = Environment.GetCommandLineArgs();

            if (arguments.Length > 1)
            {
                // Element 0 is the program path, so this tests the first real argument,
                // case-insensitively: "/batch" and "Batchrun" both count as batch mode.
                isBatchModus = arguments[1].ToUpper().Contains("BATCH");
            }
        }

        /// <summary>
        /// Wraps an already filled provider, with no factory and no loading step; CurrentRuntime
        /// stays 0.
        /// </summary>
        internal ApplicationServices(IServiceProvider serviceProvider)
        {
            m_serviceContainer = serviceProvider.ThrowIfNull(nameof(serviceProvider));
        }

        #endregion

        #region Properties

        public string Name
        {
            get { return GetType().FullName; }
        }

        public int CurrentRuntime { get; private set; }

        [Obsolete("Ein Zugriff auf die Instanz sollte vermieden werden, ist nur noch für Notfälle vorgesehen")]
        public static HIT.Contract.IApplicationService Instance
        {
            get
            {
                // The mutex is released in the finally block even when construction or loading
                // throws.
                m_mutex.WaitOne();
                try
                {
                    if (m_singleton == null)
                    {
                        lock (m_lock)
                        {
                            if (m_singleton == null)
                            {
                                var serviceContainerFactory = new ServiceContainerFactory();
                                m_singleton = new ApplicationServices(0,
                                                                      serviceContainerFactory);
                                m_singleton.BeginLoad();
                                m_singleton.EndLoad();
                            }
                        }
                    }
                }
                finally
                {
                    m_mutex.ReleaseMutex();
                }

                return m_singleton;
            }
        }

        #endregion

        #region public methods

        public static HIT.Contract.IApplicationService GetInstance()
        {
            return ApplicationServices.Instance;
        }

        // Über diese Methode greift man auf Singletons zu....
        public static T getSingletonService<T>() where T : class
        {
            // A request for IServiceProvider gets the underlying container object itself rather
            // than a lookup result.
            if (typeof(IServiceProvider) == typeof(T))
            {
                return (T)(object)((ApplicationServices)ApplicationServices.Instance).m_serviceContainer;
            }

            // Any other type is resolved through the container via the instance's IServiceProvider
            // view; both paths first create and load the singleton if it does not exist yet.
            return ((IServiceProvider)ApplicationServices.Instance).GetService<T>();
        }

        // Private Destroy-Methode hinter IDisposible
        // Da sie aufgerufen wird von der pblic methode Destory wird sie von innen mit der aktuellen Instanz aufgerufen
        private static void Destroy(HIT.Contract.IApplicationService obj)
        {
            // Only an ApplicationServices can be disposed here; any other implementation is
            // ignored.
            var dispo = obj as ApplicationServices;
            if (dispo != null)
            {
                dispo.Dispose();
                dispo = null;
            }
        }

        /// <summary>
        ///     Destorys the current ApplicationService Instance.
        ///     The ApplicationService will be destroyed by this Call.
        ///     <u><b>Danger: The ApplicationService will not be usable after this Call!</b></u>
        /// </summary>
        public static void Destroy()
        {
            // Goes through Instance, so calling Destroy before any access first creates and loads
            // the singleton and then disposes it; m_singleton keeps referring to the disposed
            // object.
            Destroy(ApplicationServices.Instance);
        }

        public object GetService(Type serviceType)
        {
            // The container is null before BeginLoad and after Dispose, so a lookup in those
            // states fails with this exception instead of a NullReferenceException.
            if (m_serviceContainer == null)
            {
                throw new InvalidOperationException("Dienste nicht geladen?");
            }

            return m_serviceContainer.GetService(serviceType);
        }

        public T GetService<T>() where T : class, IService
        {
            // A missing service yields null; a registered object of another type makes the cast
            // throw InvalidCastException.
            return (T)GetService(typeof(T));
        }

        public R GetService<T, R>() where T : class, IService, R where R : class
        {
            // Because T derives from R, a found service always converts; null comes back only when
            // no T is registered.
            return GetService<T>() as R;
        }

        /// <summary>
        ///     Creates a Serviceprovider object for dlls als subclasses of ApplicationServices
        ///     Will be used in Dependencyies to load the singleton-Seervices on demand.
        /// </summary>
        /// <returns></returns>
        public SellaVia.Services.IApplicationService CreateNewRuntime()
        {
            // Example: the singleton at level 0 gives 1, which passes the check; a runtime at
            // level 1 gives 2 and throws.
            var maxlevel = CurrentRuntime + 1;

            if (maxlevel > m_maxRuntimeLevel)
            {
                throw new InvalidOperationException("Maximum Runtime exceeded.");
            }

            // The new instance shares this factory but gets a container of its own, built anew
            // from the configured references.
            var appServiceProvider = new ApplicationServices(maxlevel,
                                                             m_containerFactory);
            appServiceProvider.BeginLoad();
            appServiceProvider.EndLoad();

            return appServiceProvider;
        }

        void IApplicationServices.AddService(IService service)
        {
            // Adding and removing services through this IApplicationServices view is refused; the
            // interop object registered in BeginLoad supports those operations.
            throw new NotSupportedException();
        }

        void IApplicationServices.AddService(Type serviceType)
        {
            throw new NotSupportedException();
        }

        IService IApplicationServices.GetService(Type serviceType)
        {
            // Returns null for a registered object that is not an IService, instead of throwing.
            return GetService(serviceType) as IService;
        }

        void IApplicationServices.RemoveService(Type serviceType)
        {
            throw new NotSupportedException();
        }

        #endregion

        #region interface IDisposible

        /// <summary>
        ///     Save Serviceprovider and clean up task on local IDisposables
        /// </summary>
        public void Dispose()
        {
            // save cleanup local resources
            if (m_serviceContainer is IDisposable)
            {
                // this will cause call of DIspose in ServiceContainer
                (m_serviceContainer as IDisposable).Dispose();
            }

            // Cleared so that later GetService calls throw InvalidOperationException instead of
            // using the disposed container.
            m_serviceContainer = null;
        }

        #endregion

        #region protected methods

        protected void BeginLoad()
        {
            // The list comes from the "Services" configuration section and is null if the section
            // is missing, which GetServiceProvider rejects with ArgumentNullException.
            var serviceReferenceList = m_containerFactory.GetDefaultServiceReferenceList();

            // Services that fail to load are logged and left out; the out list receives the
            // delay-loading services for EndLoad.
            m_serviceContainer = m_containerFactory.GetServiceProvider(serviceReferenceList, out m_delayLoadingContainer);

            // GetServiceProvider returns an IServiceContainer, so this cast holds here.
            var serviceContainer = (IServiceContainer)m_serviceContainer;

            {
                // Both entries are added after all configured services, so the interop wrapper
                // takes its snapshot of the configured services from an already filled container.
                serviceContainer.AddService<HIT.Contract.IApplicationService>(this);
                serviceContainer.AddService<IApplicationServices>(new Interop.ApplicationServices(serviceContainer, serviceReferenceList));
            }
        }

        protected void EndLoad()
        {
            // now do the finalization for all our delay loading services since now all services up to this point are resolved
            // A service that fails here is logged and skipped, as one that fails to be created is,
            // and the rest still complete.
            m_delayLoadingContainer.ForEach(service =>
            {
                try
                {
                    service.OnContainerLoadFinished(m_serviceContainer);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message + " by Type " + service.GetType().FullName);
                }
            });
            // Cleared after use, so EndLoad runs once per BeginLoad; a second call would hit a
            // null list.
            m_delayLoadingContainer = null;
        }

        #endregion
    }
}
