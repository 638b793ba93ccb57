/*
 * Drives the wizard dialog through a collection view over its pages, whose current item is the
 * page shown, plus Cancel, Back, Next and Finished buttons. Back and Next move the view's current
 * position; each command is enabled only when a page exists before or after the current one. A
 * one-way binding shows the Finished button exactly when Next is hidden, and OnCurrentChanged
 * updates Next on every page change, so Finished appears only on the last page. Finish finds the
 * Wizard window in the service provider, where PartCommunityService registers it, and ends the
 * dialog with a true result.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Data;
using FentaVan.Extensions;
using FentaVan.Bindings.Storage;
using FentaVan.WPF.Controls;
using FentaVan.Windows.ViewModels;
using HIT.Resources;

namespace HIT.Windows.ViewModels
{
    internal class WizardViewModel : AbstractControlViewModel
    {
        readonly IServiceProvider m_serviceProvider;
        readonly BindingCollection m_bindings;
        readonly ICollectionView m_view;
        readonly ButtonViewModel m_cancel;
        readonly ButtonViewModel m_back;
        readonly ButtonViewModel m_next;
        readonly ButtonViewModel m_ok;

        public WizardViewModel()
        {
            m_bindings = new BindingCollection();
            m_view = CollectionViewSource.GetDefaultView(new object[]
            {
                new TreeViewModel()
            });
            m_cancel = new ButtonViewModel
            {
                Content = WizardResource.Cancel,
                IsCancel = true
            };
            m_back = new ButtonViewModel
            {
                Content = WizardResource.Back,
                Command = new DelegateCommand(NavigatePrevious, CanNavigatePrevious)
            };
            m_next = new ButtonViewModel
            {
                Content = WizardResource.Next,
                Command = new DelegateCommand(NavigateNext, CanNavigateNext)
            };
            m_ok = new ButtonViewModel
            {
                Content = WizardResource.Finished,
                IsDefault = true,
                Command = new DelegateCommand(Finish)
            };

            // setup
            m_bindings.AddOneWay(() => Next.IsVisible, () => Ok.IsVisible, isVisible => !isVisible, false);

            foreach (var binding in m_bindings.Where(b => b.Mode == FentaVan.Bindings.BindingMode.OneWay))
            {
                binding.ForceTargetUpdate();
            }
        }

        public WizardViewModel(System.IServiceProvider serviceProvider)
            : this()
        {
            m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider");
            // Replaces the single-page view set by the parameterless constructor, which a readonly
            // field allows inside a constructor. The wizard then has two pages: the tree first,
            // then the summary.
            m_view = CollectionViewSource.GetDefaultView(new object[]
            {
                new TreeViewModel(serviceProvider),
                new SummaryViewModel(serviceProvider)
            });

            m_view.CurrentChanged += OnCurrentChanged;
            // A non-empty default view normally starts on its first item, so the handler is run
            // once here to set Next and Ok for that page. Later page changes arrive through
            // CurrentChanged.
            if (m_view.CurrentItem != null)
            {
                OnCurrentChanged(m_view, System.EventArgs.Empty);
            }
        }

        public string Title
        {
            get
            {
                return WizardResource.WizardTitel;
            }
        }

        public ICollectionView View
        {
            get
            {
                return m_view;
            }
        }

        public ButtonViewModel Cancel
        {
            get
            {
                return m_cancel;
            }
        }

        public ButtonViewModel Back
        {
            get
            {
                return m_back;
            }
        }

        public ButtonViewModel Next
        {
            get
            {
                return m_next;
            }
        }

        public ButtonViewModel Ok
        {
            get
            {
                return m_ok;
            }
        }

        void OnCurrentChanged(object sender, System.EventArgs e)
        {
            Next.IsVisible = CanNavigateNext(null);
        }

        bool CanNavigatePrevious(object parameter)
        {
            return View.CurrentPosition > 0;
        }

        void NavigatePrevious(object parameter)
        {
            View.MoveCurrentToPrevious();
        }

        bool CanNavigateNext(object parameter)
        {
            // Counts the pages on each call. With two pages, position 0 gives 0 < 1, so Next is
            // shown and Finished hidden; position 1 gives 1 < 1, which is false, so Next hides and
            // Finished shows.
            return View.CurrentPosition < View.Cast<object>().Count() - 1;
        }

        void NavigateNext(object parameter)
        {
            View.MoveCurrentToNext();
        }

        void Finish(object parameter)
        {
            var wizard = m_serviceProvider.GetService<Wizard>();
            if (wizard != null)
            {
                // Setting DialogResult on the modal window ends ShowDialog in
                // PartCommunityService.Show with a true result.
                wizard.DialogResult = true;
                wizard.Close();
            }
        }
    }
}
