/*
 * Opens the wizard dialog as a host service. The container first calls OnContainerLoadFinished,
 * which keeps the provider and merges the wizard templates into the application resources. Show
 * uses that provider as the parent of a fresh nested container that it builds on each call. It
 * registers the dialog model, the wizard view model and the Wizard window in that container, where
 * WizardViewModel later finds the window to close it, and then blocks in ShowDialog.
 */
using System;
using System.ComponentModel.Design;
using System.Windows;
using System.Windows.Controls;
using System.Linq;
using FentaVan.Extensions;
using SellaVia.Common;
using SellaVia.Services;
using HIT.Contract;
using HIT.PartCommunity;
using HIT.PartCommunity.Model;
using HIT.Windows;
using HIT.Windows.Providers;
using HIT.Windows.Templates;
using HIT.Windows.ViewModels;

namespace HIT.Services
{
    class PartCommunityService : IPartCommunityService, IService, IDelayLoadService
    {
        IServiceProvider m_serviceProvider;
        IServiceContainer m_viewModelContainer;

        public PartCommunityService()
        {
        }

        string IService.Name
        {
            get
            {
                return GetType().FullName;
            }
        }

        public void OnContainerLoadFinished(IServiceProvider container)
        {
            m_serviceProvider = container; 

            addWizardTemplates();
        }

        public void Show()
        {
            m_viewModelContainer = createViewModelContainer();
            m_viewModelContainer.AddService(new DialogModel());

            var wizardViewModel = new WizardViewModel(m_viewModelContainer);
            m_viewModelContainer.AddService(wizardViewModel);

            var wizard = new Wizard
            {
                DataContext = wizardViewModel
            };
            // The window is added after the view model is built, which works because
            // WizardViewModel resolves the Wizard only when Finish runs.
            m_viewModelContainer.AddService(wizard);

            wizard.ShowDialog();
        }

        void addWizardTemplates()
        {
            var application = Application.Current;
            // Without a running WPF Application there is nowhere to merge the templates, so the
            // method returns and does nothing.
            if (application == null)
            {
                return;
            }

            var resources = application.Resources;
            if (resources == null)
            {
                return;
            }

            // The type check stops repeated loads from merging a second copy of the templates.
            if (resources.MergedDictionaries.OfType<WizardTemplates>().Count() == 0)
            {
                resources.MergedDictionaries.Add(new WizardTemplates());
            }
        }

        /// <summary>
        /// Services registered for one dialog stay in this child container, while lookups it cannot
        /// answer fall back to the parent provider.
        /// </summary>
        IServiceContainer createViewModelContainer()
        {
            // Nested service container
            return new ServiceContainer(m_serviceProvider);
        }
    }
}
