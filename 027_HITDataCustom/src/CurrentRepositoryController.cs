/*
 * Keeps CustomHit2ElementProviderService.CurrentRepository in step with the active design code,
 * looking up the repository registered under the code's ID whenever DesignCodeChanged fires.
 */
using FentaVan.Extensions;
using SellaVia.Common;
using System;

namespace HIT.Data.Custom
{
    internal sealed class CurrentRepositoryController
    {
        private readonly IDesignCodeService m_designCodeService;
        private readonly CustomHit2ElementProviderService m_service;

        public CurrentRepositoryController(IServiceProvider provider)
        {
            m_designCodeService = provider.GetService<IDesignCodeService>();
            // Both services are required, and a missing one fails construction with
            // ArgumentException.
            if (m_designCodeService == null)
            {
                throw new ArgumentException();
            }

            m_service = provider.GetService<CustomHit2ElementProviderService>();
            if (m_service == null)
            {
                throw new ArgumentException();
            }

            m_designCodeService.DesignCodeChanged += OnDesignCodeChanged;
            // Called once directly so CurrentRepository is set before the first change event
            // arrives.
            OnDesignCodeChanged(this, EventArgs.Empty);
        }

        private void OnDesignCodeChanged(object sender, EventArgs e)
        {
            var code = m_designCodeService.Code;
            HIT.Contract.IRepository<HIT.Contract.IHit2DataElement> repository = null;
            // Without a design code, CurrentRepository is reset to null.
            if (code != null)
            {
                m_service.Repositories.TryGetValue(code.ID, out repository);
            }
            m_service.CurrentRepository = repository;
        }
    }
}
