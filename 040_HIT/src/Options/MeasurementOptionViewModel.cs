/*
 * Backs the units-of-measure options dialog. The constructor reads the current units from the
 * application's measurement service into editable properties and builds one bindable unit list per
 * quantity, some of them narrowed by name filters. The view binds each combo box to a *View and
 * *Value pair. OKCommand copies every *Value back to the service and closes the dialog.
 * RollbackCommand reloads the values from the active design code and asks every binding to
 * refresh. Nothing reaches the service until OKCommand runs, so closing the dialog any other way
 * leaves the stored units unchanged.
 */
using FentaVan.WPF.Controls;
using SellaVia;
using SellaVia.Common;
using SellaVia.Measurement;
using HIT.Options.Properties;
using HIT.Project;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Data;

namespace HIT.Options
{
    internal class MeasurementOptionViewModel : AbstractViewModel, IDisposable
    {
        #region Aliases 

        #endregion

        #region Private fields 
        /// <summary>
        /// Kept so that RollbackCommand can resolve the design code service when it runs, not at
        /// construction.
        /// </summary>
        private IServiceProvider m_serviceProvider;
        /// <summary>
        /// There is one CollectionViewSource per combo box, and each one supplies the
        /// ICollectionView exposed by the matching *View property below.
        /// </summary>
        private CollectionViewSource mainLinearUnitView = new CollectionViewSource();
        private CollectionViewSource slabLinearUnitView = new CollectionViewSource();
        private CollectionViewSource hHITLinearUnitView = new CollectionViewSource();
        private CollectionViewSource lineloadUnitView = new CollectionViewSource();
        private CollectionViewSource lineMomentUnitView = new CollectionViewSource();
        private CollectionViewSource pointloadUnitView = new CollectionViewSource();
        private CollectionViewSource pointMomentUnitView = new CollectionViewSource();
        private CollectionViewSource distributedloadView = new CollectionViewSource();
        private CollectionViewSource eModulUnitView = new CollectionViewSource();
        private CollectionViewSource cvzSpringStiffnessUnitView = new CollectionViewSource();
        private CollectionViewSource cmTorsionalStiffnessUnitView = new CollectionViewSource();
        /// <summary>
        /// These whitelists are compared by Name in the filter methods. A unit listed here but not
        /// returned by GetUnits never appears, and a unit missing from the list is hidden from all
        /// three linear combo boxes.
        /// </summary>
        private List<string> allowLinearUnitNames = new List<string>
        {
            Linear.cm.Name,
            Linear.mm.Name,
            Linear.m.Name,
            Linear.Inch.Name,
            Linear.Feet.Name,
            Linear.Yard.Name
        };
        /// <summary>
        /// Names of the line-load units that LineloadUnitFilter lets through.
        /// </summary>
        private List<string> allowLineloadUnitNames = new List<string>
        {
            Lineload.N_mm.Name,
            Lineload.N_cm.Name,
            Lineload.kN_cm.Name,
            Lineload.kN_m.Name,
            Lineload.MN_m.Name,
            Lineload.lbf_inch.Name,
            Lineload.lbf_ft.Name,
            Lineload.kip_ft.Name
        };
        /// <summary>
        /// Names of the point-load units that PointloadUnitFilter lets through.
        /// </summary>
        private List<string> allowPointloadUnitNames = new List<string>
        {
            Pointload.N.Name,
            Pointload.kN.Name,
            Pointload.MN.Name,
            Pointload.kip.Name,
            Pointload.lbf.Name
        };
        #endregion

        #region Constructors 
        public MeasurementOptionViewModel(IServiceProvider serviceProvider)
        {
            m_serviceProvider = serviceProvider;
            // The service is requested under IMeasureUnitService but used as
            // IHitMeasurementService. If the registered object does not implement the latter, the
            // cast yields null and the first read of AppMeasureUnit below throws
            // NullReferenceException.
            var AppMeasureUnit = m_serviceProvider.GetService(typeof(IMeasureUnitService)) as IHitMeasurementService;

            // ToList takes a snapshot of the available units, so each view works over a fixed
            // list.
            mainLinearUnitView.Source = MeasurementBase<Linear, MeasurementUnit<Linear>>.GetUnits().ToList();
            // The three linear views share one list instance and get the same name filter, so they
            // offer the same six units.
            slabLinearUnitView.Source = mainLinearUnitView.Source;
            hHITLinearUnitView.Source = mainLinearUnitView.Source;
            // View is only created once Source is set, so these filter assignments must stay after
            // the Source assignments.
            mainLinearUnitView.View.Filter = LinearUnitFilter;
            slabLinearUnitView.View.Filter = LinearUnitFilter;
            hHITLinearUnitView.View.Filter = LinearUnitFilter;

            lineloadUnitView.Source = MeasurementBase<Lineload, MeasurementUnit<Lineload>>.GetUnits().ToList();
            lineloadUnitView.View.Filter = LineloadUnitFilter;

            // Line moments, point moments, distributed loads, E-modulus and both stiffness lists
            // get no filter, so they show every unit that GetUnits returns.
            lineMomentUnitView.Source = MeasurementBase<LineMoment, MeasurementUnit<LineMoment>>.GetUnits().ToList();

            pointloadUnitView.Source = MeasurementBase<Pointload, MeasurementUnit<Pointload>>.GetUnits().ToList();
            pointloadUnitView.View.Filter = PointloadUnitFilter; ;

            pointMomentUnitView.Source = MeasurementBase<PointMoment, MeasurementUnit<PointMoment>>.GetUnits().ToList();

            distributedloadView.Source = MeasurementBase<Distributedload, MeasurementUnit<Distributedload>>.GetUnits().ToList();
            // The E-modulus list reuses the distributed-load units, which is why EModulUnitValue
            // is typed MeasurementUnit<Distributedload>.
            eModulUnitView.Source = distributedloadView.Source;

            cvzSpringStiffnessUnitView.Source = MeasurementBase<SpringStiffness, MeasurementUnit<SpringStiffness>>.GetUnits().ToList();
            cmTorsionalStiffnessUnitView.Source = MeasurementBase<TorsionalStiffness, MeasurementUnit<TorsionalStiffness>>.GetUnits().ToList();

            // Seeding happens after the views are built. The values are plain auto-properties, so
            // these assignments raise no change notification, and the view picks them up when it
            // first binds.
            MainLinearUnitValue = AppMeasureUnit.MainLinearUnit;
            SlabLinearUnitValue = AppMeasureUnit.SlabLinearUnit;
            HHITLinearUnitValue = AppMeasureUnit.hHITLinearUnit;

            LineloadUnitValue = AppMeasureUnit.LineloadUnit;
            LineMomentUnitValue = AppMeasureUnit.LineMomentUnit;

            PointloadUnitValue = AppMeasureUnit.PointloadUnit;
            PointMomentUnitValue = AppMeasureUnit.PointMomentUnit;

            DistributedloadValue = AppMeasureUnit.DistributedloadUnit;
            EModulUnitValue = AppMeasureUnit.EModulUnit;

            CvzSpringStiffnessUnitValue = AppMeasureUnit.CvzSpringStiffnessUnit;
            CmTorsionalStiffnessUnitValue = AppMeasureUnit.CmTorsionalStiffnessUnit;

            // Writes all eleven values back to the service and then closes the dialog. The command
            // parameter must be the dialog Window; any other object makes the cast yield null and
            // the DialogResult assignment throw.
            OKCommand = new DelegateCommand(p =>
            {
                AppMeasureUnit.MainLinearUnit = MainLinearUnitValue;
                AppMeasureUnit.SlabLinearUnit = SlabLinearUnitValue;
                AppMeasureUnit.hHITLinearUnit = HHITLinearUnitValue;

                AppMeasureUnit.LineloadUnit = LineloadUnitValue;
                AppMeasureUnit.LineMomentUnit = LineMomentUnitValue;

                AppMeasureUnit.PointloadUnit = PointloadUnitValue;
                AppMeasureUnit.PointMomentUnit = PointMomentUnitValue;

                AppMeasureUnit.DistributedloadUnit = DistributedloadValue;
                AppMeasureUnit.EModulUnit = EModulUnitValue;

                AppMeasureUnit.CvzSpringStiffnessUnit = CvzSpringStiffnessUnitValue;
                AppMeasureUnit.CmTorsionalStiffnessUnit = CmTorsionalStiffnessUnitValue;

                (p as System.Windows.Window).DialogResult = true;
            });

            // Resets only the dialog's values to the design code defaults. The service itself is
            // not touched until OKCommand runs.
            RollbackCommand = new DelegateCommand(p =>
            {
                // The design code is resolved on each execution, so the defaults match whichever
                // code is active at that moment. If Code is not a DesignCode, designCode is null
                // and the next line throws.
                var designCode = (m_serviceProvider.GetService(typeof(IDesignCodeService)) as IDesignCodeService).Code as DesignCode;
                MainLinearUnitValue = designCode.MainLinearUnit;
                SlabLinearUnitValue = designCode.SlabLinearUnit;
                HHITLinearUnitValue = designCode.hHITLinearUnit;

                LineloadUnitValue = designCode.LineloadUnit;
                LineMomentUnitValue = designCode.LineMomentUnit;

                PointloadUnitValue = designCode.PointloadUnit;
                PointMomentUnitValue = designCode.PointMomentUnit;

                DistributedloadValue = designCode.DistributedloadUnit;
                EModulUnitValue = designCode.EModulUnit;

                CvzSpringStiffnessUnitValue = designCode.CvzSpringStiffnessUnit;
                CmTorsionalStiffnessUnitValue = designCode.CmTorsionalStiffnessUnit;

                // The *Value properties do not notify on their own. Raising one change with an
                // empty property name tells WPF that all properties changed, so every combo box
                // rereads its selection. Without it, the reset values would not show.
                firePropertyChangedEvent(new PropertyChangedEventArgs(string.Empty));
            });
        }
        #endregion

        #region Public Properties 
        /// <summary>
        /// Localized labels for the dialog, read from the resources on each get.
        /// </summary>
        public string Title
        { get { return HIT.Options.Properties.Resources.UnitsOfMeasureSetting; } }

        public string Units
        { get { return Resources.Units; } }

        public string BasicLengthUnit
        { get { return Resources.BasicLengthUnit; } }

        public string LengthUnitOfThePlateGeometry
        { get { return Resources.LengthUnitOfThePlateGeometry; } }

        public string LengthMeasurementOfTheHeightOfTheHitElements
        { get { return Resources.LengthMeasurementOfTheHeightNofTheHITElements; } }


        public string LineloadsUnit
        { get { return Resources.Lineloads; } }

        public string LinemomentsUnit
        { get { return Resources.Linemoments; } }



        public string PointloadsUnit
        { get { return Resources.Pointloads; } }

        public string PointmomentsUnit
        { get { return Resources.Pointmoments; } }


        public string DistributedloadsUnits
        { get { return Resources.Distributedloads; } }

        public string E_ModulusUnit
        { get { return Resources.EModulus; } }

        public string VerticalSpringUnit
        { get { return Resources.VerticalSpring; } }

        public string TorsionSpringUnit
        { get { return Resources.TorsionSpring; } }


        public string OKDescription
        { get { return Resources.OK; } }

        public string CancelDescription
        { get { return Resources.Cancel; } }

        public string DefaultAll_Description
        { get { return Resources.DefaultAll; } }


        /// <summary>
        /// Each *View property returns the view to bind as ItemsSource, and the matching *Value
        /// property holds the selected unit.
        /// </summary>
        public ICollectionView MainLinearUnitView
        {
            get { return mainLinearUnitView.View; }
        }

        /// <summary>
        /// These are plain auto-properties without change notification, which is why
        /// RollbackCommand has to raise a refresh itself.
        /// </summary>
        public MeasurementUnit<Linear> MainLinearUnitValue
        {
            get; set;
        }

        public ICollectionView SlabLinearUnitView
        {
            get { return slabLinearUnitView.View; }
        }

        public MeasurementUnit<Linear> SlabLinearUnitValue
        {
            get; set;
        }

        public ICollectionView HHITLinearUnitView
        {
            get { return hHITLinearUnitView.View; }
        }

        public MeasurementUnit<Linear> HHITLinearUnitValue
        {
            get; set;
        }


        public ICollectionView LineloadUnitView
        {
            get { return lineloadUnitView.View; }
        }

        public MeasurementUnit<Lineload> LineloadUnitValue
        {
            get; set;
        }


        public ICollectionView LineMomentUnitView
        {
            get { return lineMomentUnitView.View; }
        }

        public MeasurementUnit<LineMoment> LineMomentUnitValue
        {
            get; set;
        }



        public ICollectionView PointloadUnitView
        {
            get { return pointloadUnitView.View; }
        }

        public MeasurementUnit<Pointload> PointloadUnitValue
        {
            get; set;
        }


        public ICollectionView PointMomentUnitView
        {
            get { return pointMomentUnitView.View; }
        }

        public MeasurementUnit<PointMoment> PointMomentUnitValue
        {
            get; set;
        }


        public ICollectionView DistributedloadView
        {
            get { return distributedloadView.View; }
        }


        public MeasurementUnit<Distributedload> DistributedloadValue
        {
            get; set;
        }


        public ICollectionView EModulUnitView
        {
            get { return eModulUnitView.View; }
        }

        public MeasurementUnit<Distributedload> EModulUnitValue
        {
            get; set;
        }


        public ICollectionView CvzSpringStiffnessUnitView
        {
            get { return cvzSpringStiffnessUnitView.View; }
        }

        public MeasurementUnit<SpringStiffness> CvzSpringStiffnessUnitValue
        {
            get; set;
        }

        public ICollectionView CmTorsionalStiffnessUnitView
        {
            get { return cmTorsionalStiffnessUnitView.View; }
        }

        public MeasurementUnit<TorsionalStiffness> CmTorsionalStiffnessUnitValue
        {
            get; set;
        }

        /// <summary>
        /// Both commands are set once in the constructor; the private setters keep them from being
        /// replaced from outside.
        /// </summary>
        public DelegateCommand OKCommand { get; private set; }

        public DelegateCommand RollbackCommand { get; private set; }
        #endregion

        #region Public Methods 
        public void Dispose()
        {
        }
        #endregion

        #region Protected Methods 

        #endregion

        #region Private Methods 
        /// <summary>
        /// Items that are not linear units fail the cast and are excluded. Any other unit passes
        /// only if its Name equals one of allowLinearUnitNames. A unit named like Linear.mm passes,
        /// while any unit outside the six listed names is hidden.
        /// </summary>
        private bool LinearUnitFilter(object item)
        {
            var itemValue = item as MeasurementUnit<Linear>;
            return itemValue != null && allowLinearUnitNames.Where(n => (n == itemValue.Name)).Any();
        }

        /// <summary>
        /// Same rule as LinearUnitFilter, checked against the eight allowed line-load names.
        /// </summary>
        private bool LineloadUnitFilter(object item)
        {
            var itemValue = item as MeasurementUnit<Lineload>;
            return itemValue != null && allowLineloadUnitNames.Where(n => (n == itemValue.Name)).Any();
        }

        /// <summary>
        /// Same rule again, checked against the five allowed point-load names.
        /// </summary>
        private bool PointloadUnitFilter(object item)
        {
            var itemValue = item as MeasurementUnit<Pointload>;
            return itemValue != null && allowPointloadUnitNames.Where(n => (n == itemValue.Name)).Any();
        }

        #endregion

    }
}
