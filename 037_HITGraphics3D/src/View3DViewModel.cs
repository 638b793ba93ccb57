/*
 * Supplies the localized labels for the 3D view's transparency and view-mode controls. When the
 * language service reports a culture change, it raises a change notification for every property,
 * so bound labels read the resource strings again.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Media.Animation;
using Petzold.Media3D;
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Services;


namespace HIT.Graphics3D
{
    class View3DViewModel : INotifyPropertyChanged
    {

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        #region Properties

        public string Transparency_Description
        {
            get
            {
                return Properties.Resources.Transparency;
            }
        }

        public string ViewMode_Description
        {
            get
            {
                return Properties.Resources.ViewMode;
            }
        }

        #endregion

        #region Constructors

        public View3DViewModel()
        {
            ApplicationServices.getSingletonService<ILanguageService>().CultureChanged += (s, e) =>
            {
                // An empty property name tells WPF bindings that all properties changed, so both
                // descriptions are fetched again under the new culture.
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(String.Empty));
            };
        }

        #endregion
    }
}
