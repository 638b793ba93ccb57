/*
 * Exposes a repository of concrete Hit2DataElement objects as IRepository<IHit2DataElement>. Reads
 * pass straight through, while each write first converts the incoming interface item into a
 * Hit2DataElement via Hit2DataElementConverter and then forwards it to the inner repository. The
 * wrapper owns the inner repository and disposes it if it is disposable.
 */
using HIT.Contract;
using HIT.Data.Custom.Elements;
using System;
using System.Collections;
using System.Collections.Generic;

namespace HIT.Data.Custom.Repository
{
    internal sealed class CustomHit2ElementWrapperRepository : IRepository<IHit2DataElement>
    {
        readonly Hit2DataElementConverter m_converter;
        readonly IRepository<Hit2DataElement> m_repository;
        bool m_isDisposed = false;

        #region Construction
        public CustomHit2ElementWrapperRepository(IRepository<Hit2DataElement> repository)
        {
            if (repository == null)
                throw new ArgumentNullException("repository");

            this.m_repository = repository;
            // The converter is built around the same inner repository that receives the converted
            // items.
            this.m_converter = new Hit2DataElementConverter(repository);
        }

        ~CustomHit2ElementWrapperRepository()
        {
            this.Dispose(false);
        }
        #endregion

        #region IDisposable 成员
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        #region IEnumerable 成员
        IEnumerator IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator();
        }

        public IEnumerator<IHit2DataElement> GetEnumerator()
        {
            // Returned directly through IEnumerator<T> covariance; elements are not converted on
            // read.
            return this.m_repository.GetEnumerator();
        }
        #endregion

        #region Support method
        private void Dispose(bool disposing)
        {
            if (this.m_isDisposed)
                return;

            if (disposing)
            {
                // The runtime type is checked because the declared type does not require
                // IDisposable.
                if (this.m_repository != null && typeof(IDisposable).IsAssignableFrom(this.m_repository.GetType()))
                {
                    ((IDisposable)this.m_repository).Dispose();
                }
            }

            this.m_isDisposed = true;
        }
        #endregion

        #region IRepository 成员
        public void Add(IHit2DataElement item)
        {
            // Add, Remove and Update share one path, differing only in which inner method receives
            // the converted item.
            this.delegateToSource(this.m_repository.Add, item);
        }

        public void Remove(IHit2DataElement item)
        {
            this.delegateToSource(this.m_repository.Remove, item);
        }

        public void Submit()
        {
            // Forwarded as is, with no conversion.
            this.m_repository.Submit();
        }

        public void Update(IHit2DataElement item)
        {
            this.delegateToSource(this.m_repository.Update, item);
        }

        /// <summary>
        /// Throws ArgumentNullException for a null item and ArgumentException when the converter
        /// returns null; in both cases the inner repository is not called.
        /// </summary>
        private void delegateToSource(Action<Hit2DataElement> sourceAction, IHit2DataElement item)
        {
            if (item == null)
                throw new ArgumentNullException("item");

            Hit2DataElement wrapper = this.m_converter.CreateHit2DataElement(item);
            if (wrapper == null)
                throw new ArgumentException();

            sourceAction(wrapper);
        }
        #endregion
    }
}
