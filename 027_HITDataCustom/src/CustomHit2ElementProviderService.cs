/*
 * Supplies HIT2 data element repositories, one per design code, each stored in a "<code>.db" file
 * under the custom database directory and kept in a dictionary keyed by that code. Nothing is
 * built in the constructor: OnContainerLoadFinished creates a child service container and
 * registers this service, a lazy repository dictionary and a CurrentRepositoryController in it.
 * Repositories resolves that lazy entry, so the files are opened on first read.
 * OnContainerLoadFinished must run before Repositories is read or Dispose is called, since both
 * use the child container. CurrentRepository is a separate reference that raises PropertyChanged
 * only when it changes.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.ComponentModel.Design;
using HIT.Contract;
using HIT.Data.Custom.Repository;
using System.Collections.Generic;
using SellaVia.Common;
using FentaVan.WPF.Controls;
using SellaVia.Services;
using System.IO;
using FentaVan.Extensions;

namespace HIT.Data.Custom
{
    internal sealed class CustomHit2ElementProviderService : AbstractViewModel, ICustomHit2ElementProviderService, IService, INotifyPropertyChanged, IDisposable, IDelayLoadService
    {
        /// <summary>
        /// Lets Dispose run its cleanup once; later calls return early.
        /// </summary>
        bool m_isDisposed = false;
        /// <summary>
        /// Null until OnContainerLoadFinished runs.
        /// </summary>
        ServiceContainer m_services;

        IRepository<IHit2DataElement> m_currentRepository;
        /// <summary>
        /// One cached args instance is reused for every CurrentRepository notification.
        /// </summary>
        readonly PropertyChangedEventArgs m_currentRepositoryArgs = new PropertyChangedEventArgs("CurrentRepository");

        #region Construction
        public CustomHit2ElementProviderService()
        {
        }

        /// <summary>
        /// Passes false so the finalizer thread touches no managed members and only marks the
        /// instance disposed.
        /// </summary>
        ~CustomHit2ElementProviderService()
        {
            this.Dispose(false);
        }
        #endregion

        #region AbstractService
        public string Name
        {
            get
            {
                return this.GetType().FullName;
            }
        }
        #endregion

        #region ICustomHit2ElementProviderService 成员
        public Dictionary<string, IRepository<IHit2DataElement>> Repositories
        {
            get
            {
                // Every read resolves the same Lazy instance, so the first read runs
                // createRepositories and later reads return that same dictionary.
                Lazy<Dictionary<string, IRepository<IHit2DataElement>>> lazy = this.m_services.GetService<Lazy<Dictionary<string, IRepository<IHit2DataElement>>>>();
                return lazy.Value;
            }
        }

        public IRepository<IHit2DataElement> CurrentRepository
        {
            set
            {
                // Reference comparison: assigning the instance already held raises no event.
                if (this.m_currentRepository != value)
                {
                    this.m_currentRepository = value;
                    this.firePropertyChangedEvent(this.m_currentRepositoryArgs);
                }
            }
            get
            {
                return this.m_currentRepository;
            }
        }
        #endregion

        #region IDisposable 成员
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        #region IDelayLoadService 成员

        public void OnContainerLoadFinished(IServiceProvider container)
        {
            // Lookups not satisfied by the child container fall through to the container passed in
            // as its parent.
            this.m_services = new ServiceContainer(container);
            this.m_services.AddService<CustomHit2ElementProviderService>(this);
            // The Lazy is registered rather than the dictionary, so no database file is touched
            // until Repositories is first read.
            this.m_services.AddService<Lazy<Dictionary<string, IRepository<IHit2DataElement>>>>(new Lazy<Dictionary<string, IRepository<IHit2DataElement>>>(this.createRepositories));
            // Registered last, so the container the controller receives already holds this service
            // and the lazy dictionary.
            this.m_services.AddService<CurrentRepositoryController>(new CurrentRepositoryController(this.m_services));
        }

        #endregion

        #region Support method
        private void Dispose(bool disposing)
        {
            if (this.m_isDisposed)
                return;

            if (disposing)
            {
                Lazy<Dictionary<string, IRepository<IHit2DataElement>>> lazy = this.m_services.GetService<Lazy<Dictionary<string, IRepository<IHit2DataElement>>>>();
                // Checking IsValueCreated avoids building every repository just to dispose it.
                if (lazy != null && lazy.IsValueCreated && lazy.Value != null)
                {
                    foreach (KeyValuePair<string, IRepository<IHit2DataElement>> pair in lazy.Value)
                    {
                        IRepository<IHit2DataElement> repository = pair.Value;
                        // Null entries and repositories that do not implement IDisposable are
                        // skipped.
                        if (repository != null && typeof(IDisposable).IsAssignableFrom(repository.GetType()))
                        {
                            ((IDisposable)repository).Dispose();
                        }
                    }

                    // Emptied after disposal so the dictionary holds no disposed repositories.
                    lazy.Value.Clear();
                }

                this.m_services.Dispose();
            }

            // Set on both paths, so a finalized instance is also marked disposed.
            this.m_isDisposed = true;
        }

        private Dictionary<string, IRepository<IHit2DataElement>> createRepositories()
        {
            Dictionary<string, IRepository<IHit2DataElement>> repositories = new Dictionary<string, IRepository<IHit2DataElement>>();
            HIT.Data.Custom.Repository.RepositoryFactory factory = new HIT.Data.Custom.Repository.RepositoryFactory();

            #region 并行数据库文件夹
            // A failure here is only logged; each creator call below still runs and may fail on
            // its own.
            try
            {
                if (!Directory.Exists(ProgramProperties.CustomDatabaseDirectory))
                {
                    Directory.CreateDirectory(ProgramProperties.CustomDatabaseDirectory);
                }
            }
            catch(Exception ex)
            {
                Console.Error.WriteLine(ex.Message);
            }
            #endregion
            // Failures are logged per design code and that key is left out, so the dictionary can
            // hold fewer than fourteen entries. Example: "NL HIT2" maps to "NL HIT2.db" in the
            // custom database directory.
            Action<string> creator = designCode =>
            {
                try
                {
                    string databaseFile = Path.Combine(ProgramProperties.CustomDatabaseDirectory, string.Format("{0}.{1}", designCode, "db"));
                    repositories.Add(designCode, factory.CreateRepository(databaseFile));
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex.Message);
                }
            };
            #region 标准
            creator("DIN 1045-1 HIT2");
            creator("NL HIT2");
            creator("PL HIT2");
            creator("CZ HIT2");
            creator("EC2 CZ HIT2");
            creator("CZ EC2 HIT2");
            creator("SIA 262 HIT2");
            creator("BS HIT2");
            creator("SWE HIT2");
            creator("SWE EC2 HIT2");
            creator("BEL HIT2");
            creator("A HIT2");
            creator("ETA HIT2");
            creator("US HIT2");
            #endregion
            // Enumerates the DIN repository once while the dictionary is built. This is skipped
            // if its creator failed and the key is missing.
            IRepository<IHit2DataElement> dinRepository;
            if (repositories.TryGetValue("DIN 1045-1 HIT2", out dinRepository))
                dinRepository.Count();
            return repositories;
        }
        #endregion
    }
}
