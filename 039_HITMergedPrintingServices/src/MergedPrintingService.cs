/*
 * Prints a list of positions as one merged document, either through a WPF print preview or a
 * Windows Forms print dialog. Show clones the current print options and runs a wizard; on
 * acceptance, start builds a PrintingControler and passes it straight to OnRunWorkerCompleted,
 * which opens the preview or prints. Printing then drives the rest. The PrintDocument's BeginPrint
 * event makes PrintingControler start a background worker whose iterate loop calculates each
 * position, while PrintingObject's PrintPage handler pumps messages until iterate hands it the
 * next position. The two sides coordinate only through the IsWaiting, IsPrinting and
 * HasNextPosition flags, which they poll while calling DoEvents.
 */
using FentaVan;
using FentaVan.Extensions;
using SellaVia;
using SellaVia.Common;
using SellaVia.Contact;
using SellaVia.Log;
using SellaVia.Services;
using SellaVia.TestWriter.Contracts;
using HIT.Contract;
using HIT.MergedPrinting.Resources;
using HIT.Options.Services;
using HIT.Services;
using SellaVia.WPF.Controlls.PrintPreviewDialog;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Configuration;
using System.Diagnostics;
using System.Drawing.Printing;
using System.Linq;
using System.Threading;
using System.Windows;
using DrawingPaper = System.Drawing.Printing.PaperSize;
using PrintDialog = System.Windows.Forms.PrintDialog;
using DialogResult = System.Windows.Forms.DialogResult;

namespace HIT.MergedPrinting.Services
{
    /// <summary>
    /// Provider service for merged printing service
    /// </summary>
    internal class MergedPrintingService : IMergedPrintingService, IDelayLoadService
    {
        #region public-event-section

        /// <summary>
        /// INotifyCollectionChanged.CollectionChanged event handler
        /// </summary>
        public event System.Collections.Specialized.NotifyCollectionChangedEventHandler CollectionChanged
        {
            // Subscribers are attached directly to the Positions collection, which the constructor
            // always creates, so handlers receive that collection's own add, remove and reset
            // notifications.
            add
            {
                if (Positions != null)
                {
                    Positions.CollectionChanged += value;
                }
            }

            remove
            {
                if (Positions != null)
                {
                    Positions.CollectionChanged -= value;
                }
            }
        }

        /// <summary>
        /// MergedPrintingService notify information changed event
        /// </summary>
        public event NotifyInformationEventHandler InformationChanged;

        /// <summary>
        /// MergedPrintingService ProgressStart event
        /// </summary>
        public event EventHandler ProgressStart;

        /// <summary>
        /// MergedPrintingService event IMergedPrintingService.ProgressChanged
        /// </summary>
        event ProgressChangedEventHandler IMergedPrintingService.ProgressChanged
        {
            add
            {
                lock (m_lock)
                {
                    m_backgroundWorker.ProgressChanged += value;
                }
            }
            remove
            {
                lock (m_lock)
                {
                    m_backgroundWorker.ProgressChanged -= value;
                }
            }
        }

        /// <summary>
        /// MergedPrintingService ProgressEnd event
        /// </summary>
        public event EventHandler ProgressEnd;

        #endregion

        #region private-filed-section

        /// <summary>
        /// Guards subscription changes to the outer worker's ProgressChanged event.
        /// </summary>
        private object m_lock = new object();

        /// <summary>
        /// Outer worker; CancelProgress requests its cancellation, and start waits for it to go
        /// idle before building a controller.
        /// </summary>
        private BackgroundWorker m_backgroundWorker = new BackgroundWorker();

        private List<IPosition> m_list = new List<IPosition>();

        #endregion

        #region private-property-section

        /// <summary>
        /// Identifies the service by its full runtime type name, so a derived type would report its
        /// own name.
        /// </summary>
        public string Name
        {
            get
            {
                return GetType().FullName;
            }
        }

        /// <summary>
        /// Set by OnContainerLoadFinished; Show, init, GetPrintServices and OnRunWorkerCompleted
        /// all resolve services from it, so that call has to happen first.
        /// </summary>
        private IServiceProvider ServiceContainer { get; set; }

        /// <summary>
        /// Positions to print, in print order; init clears it on each Show, and start does nothing
        /// when it is empty.
        /// </summary>
        internal ObservableCollection<IPosition> Positions { get; private set; }

        /// <summary>
        /// Working copy of the printing options, cloned in init so the wizard can edit it without
        /// touching the live options until the dialog is accepted.
        /// </summary>
        internal IResultPrintOption PrintOption { get; private set; }

        private PrintingControler m_controler;

        private PrintingControler Controler
        {
            get
            {
                return m_controler;
            }

            // Moves the three event subscriptions from the old controller to the new one, so a
            // replaced controller no longer forwards messages or end notifications here; assigning
            // the same instance again does nothing.
            set
            {
                if (value != this.Controler)
                {
                    if (this.Controler != null)
                    {
                        m_controler.PrintingStarted -= OnPrintingStarted;
                        m_controler.InformationChanged -= OnInformationChanged;
                        m_controler.PrintingEnded -= OnPrintingEnded;
                    }

                    m_controler = value;

                    if (this.Controler != null)
                    {
                        m_controler.PrintingStarted += OnPrintingStarted;
                        m_controler.InformationChanged += OnInformationChanged;
                        m_controler.PrintingEnded += OnPrintingEnded;
                    }
                }
            }
        }

        /// <summary>
        /// Defaults to true in the constructor; while true, the start and end messages raised here
        /// and every message from the controller are suppressed.
        /// </summary>
        public bool IsTestRecord { get; set; }

        #endregion

        #region internal-ctor-section

        /// <summary>
        /// Wires the outer worker's work and completion handlers once; the handlers expect a
        /// MergedPrintingService as argument and a PrintingControler as result.
        /// </summary>
        public MergedPrintingService()
        {
            m_backgroundWorker.WorkerSupportsCancellation = true;
            m_backgroundWorker.WorkerReportsProgress = true;

            m_backgroundWorker.DoWork += OnDoWork;
            m_backgroundWorker.RunWorkerCompleted += OnRunWorkerCompleted;

            Positions = new ObservableCollection<IPosition>();
            IsTestRecord = true;
        }

        #endregion

        #region private-method-section

        /// <summary>
        /// Lets pending UI work run so the polling loops in this file do not freeze the window.
        /// Under WPF it synchronously invokes an empty delegate at Background priority, which
        /// returns only after the dispatcher has processed queued items of higher priority. Without
        /// a WPF application it falls back to the Windows Forms message pump.
        /// </summary>
        public static void DoEvents()
        {
            if (Application.Current != null)
            {
                Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background, new ThreadStart(delegate { }));
            }
            else
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }

        /// <summary>
        /// Only drops the container reference; the worker and any current controller are left as
        /// they are.
        /// </summary>
        public void Dispose()
        {
            ServiceContainer = null;
        }

        public void CancelProgress()
        {
            if (m_backgroundWorker.IsBusy)
            {
                m_backgroundWorker.CancelAsync();
            }
        }

        /// <summary>
        /// When the wizard is accepted, the edited options are copied back into the live printing
        /// options and the chosen address is stored under the Culture/Address setting before
        /// printing starts. Any exception, whether from the wizard or from printing, is logged and
        /// not rethrown.
        /// </summary>
        public void Show(bool withPreview)
        {
            m_WithPreview = withPreview;
            try
            {
                // Must run before the wizard is created, so the wizard sees an empty position list
                // and a fresh copy of the options.
                init();

                MergedPrintingWizard window = new MergedPrintingWizard(ServiceContainer);

                if (window.ShowDialog() == true)
                {
                    var service = ServiceContainer.GetService<IPrinting>();
                    if (service != null)
                    {
                        ((IResultPrintOption)service.Options).AdjustValues(PrintOption);
                        Setting.SetValue("Culture", "Address", PrintOption.Address);
                    }

                    start();
                }
            }
            catch (Exception ex)
            {
                LogWriter.Write(SellaVia.Log.ELogType.RUN, ex);
            }
        }

        #endregion

        #region delayloader-section

        /// <summary>
        /// Wraps the host container in a new one that also registers this instance under its own
        /// type, so code resolving from ServiceContainer can reach this service.
        /// </summary>
        public void OnContainerLoadFinished(IServiceProvider container)
        {
            ServiceContainer sc = new ServiceContainer(container);
            sc.AddService<MergedPrintingService>(this);
            this.ServiceContainer = sc;
        }

        #endregion

        #region event-handler-section

        private void OnPrintingStarted(object sender, EventArgs e)
        {
            if (IsTestRecord == false)
                fireInformationChangedEvent("Printing Started");
        }

        private void OnInformationChanged(object sender, NotifyInformationEventArgs args)
        {
            fireInformationChangedEvent(args.Info);
        }

        /// <summary>
        /// ProgressEnd is raised every time printing ends, whereas the text message depends on
        /// IsTestRecord.
        /// </summary>
        private void OnPrintingEnded(object sender, EventArgs e)
        {
            if (IsTestRecord == false)
                fireInformationChangedEvent("Printing Ended");

            fireProgressEndEvent();
        }

        #endregion

        #region private-method-section

        /// <summary>
        /// Reads the MergePrintingServices configuration section as a service provider for the
        /// printing run and copies the host's IPlusService and option values into it, so the run
        /// uses the same settings as the host. Returns null when the section is absent, and then no
        /// options are copied.
        /// </summary>
        private IServiceProvider GetPrintServices()
        {
            var services = (IServiceProvider)ConfigurationManager.GetSection("MergePrintingServices");

            if (services != null)
            {
                // The IPlusService is added only when the section object is also a container that
                // accepts registrations.
                if (typeof(IServiceContainer).IsAssignableFrom(services.GetType()))
                    ((IServiceContainer)services).AddService<IPlusService>(ServiceContainer.GetService<IPlusService>());

                services.GetService<OptionsService>().OptionsPrinting = ServiceContainer.GetService<IOptionsService>().OptionsPrinting;
                services.GetService<OptionsService>().Options2D = ServiceContainer.GetService<IOptionsService>().Options2D;
                services.GetService<OptionsService>().Options3D = ServiceContainer.GetService<IOptionsService>().Options3D;
                services.GetService<OptionsService>().AlternativeDefaultPrinter = ServiceContainer.GetService<IOptionsService>().AlternativeDefaultPrinter;
            }

            return services;
        }

        /// <summary>
        /// Clones through ICloneable; if no IPrinting service is registered, PrintOption keeps its
        /// previous value.
        /// </summary>
        private void init()
        {
            Positions.Clear();

            var printingSevice = ServiceContainer.GetService<IPrinting>();

            if (printingSevice != null)
            {
                this.PrintOption = (IResultPrintOption)((ICloneable)printingSevice.Options).Clone();
            }
        }

        #region private-fire-event-method-section

        private void fireInformationChangedEvent(string info)
        {
            if (this.InformationChanged != null)
            {
                this.InformationChanged(this, new NotifyInformationEventArgs(info));
            }
        }

        private void fireProgressStartEvent()
        {
            if (this.ProgressStart != null)
            {
                this.ProgressStart(this, EventArgs.Empty);
            }
        }

        private void fireProgressEndEvent()
        {
            if (this.ProgressEnd != null)
            {
                this.ProgressEnd(this, EventArgs.Empty);
            }
        }

        #endregion

        #region background-service-method-section

        /// <summary>
        /// Pumps messages until any earlier run of the outer worker has finished. It then builds a
        /// controller for the current positions and passes it synchronously to OnRunWorkerCompleted
        /// as a non-cancelled result, without starting the outer worker.
        /// </summary>
        private void start()
        {
            CancelProgress();

            while (m_backgroundWorker.IsBusy)
                DoEvents();

            if (this.Positions.Count > 0)
            {
                // ProgressStart is raised before the controller exists; the matching ProgressEnd
                // comes from OnPrintingEnded once the document finishes.
                fireProgressStartEvent();
                Controler = new PrintingControler(GetPrintServices(), this.Positions, IsTestRecord);
                RunWorkerCompletedEventArgs e = new RunWorkerCompletedEventArgs(this.Controler, null, false);
                OnRunWorkerCompleted(this, e);
            }
        }

        #region event-handler

        /// <summary>
        /// Builds a controller for the service passed as the worker argument and returns it as the
        /// result that OnRunWorkerCompleted expects; this path does not pass IsTestRecord to the
        /// controller.
        /// </summary>
        private void OnDoWork(object sender, DoWorkEventArgs e)
        {
            var service = e.Argument as MergedPrintingService;

            if (service != null)
            {
                service.Controler = new PrintingControler(GetPrintServices(), service.Positions);

                e.Result = service.Controler;
            }
        }

        /// <summary>
        /// Reports progress only when the sender is a BackgroundWorker; any other object is
        /// ignored.
        /// </summary>
        private void reportProgress(object obj, int value)
        {
            if (obj is BackgroundWorker)
                ((BackgroundWorker)obj).ReportProgress(value);
        }

        /// <summary>
        /// Chosen in Show: true opens the WPF preview, false opens the print dialog.
        /// </summary>
        private bool m_WithPreview;

        /// <summary>
        /// Completes the run only for a non-cancelled PrintingControler result. The options and the
        /// project must be set on the PrintingObject before the document is shown, because
        /// BeginPrint and PrintPage read them.
        /// </summary>
        private void OnRunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Cancelled == false && e.Result is PrintingControler && e.Result != null)
            {
                PrintingControler controler = (PrintingControler)e.Result;

                controler.PrintingObject.PrintOptions = this.PrintOption;
                controler.PrintingObject.Project = this.ServiceContainer.GetService<IDataElementService>().Root.Project;

                if (this.m_WithPreview)
                {
                    (new WPFPrintPreviewDialog()
                    {
                        Document = controler.PrintDocument,
                        Zoom = 1
                    }).ShowDialog();
                }
                else
                {
                    // Printing happens only when the user confirms with OK; exceptions from Print
                    // are shown in a message box instead of reaching the log in Show.
                    var printDialog = new PrintDialog();//* <=== Windows forms

                    printDialog.Document = controler.PrintDocument;

                    if (printDialog.ShowDialog() == DialogResult.OK)
                    {
                        PrintDocument doc = printDialog.Document;
                        try
                        {
                            doc.Print();
                        }
                        catch (Exception ex)
                        {
                            System.Windows.MessageBox.Show(ex.Message, "Exception", MessageBoxButton.OK, MessageBoxImage.Hand);
                        }
                    }
                }


                // Disposing the controller also disposes the provider from GetPrintServices when
                // that provider is disposable. Refreshing the section makes the next GetSection
                // call read it anew instead of returning the provider just disposed.
                controler.Dispose();

                ConfigurationManager.RefreshSection("MergePrintingServices");
            }
        }

        #endregion

        #endregion

        #endregion

        #region private-printing-controler-class-section

        /// <summary>
        /// Runs the per-position work for one merged document. It owns a worker whose iterate loop
        /// selects and calculates each position and hands it to the PrintingObject, and it relays
        /// that object's start, end and message events.
        /// </summary>
        private class PrintingControler : IPrintingObject, IDisposable
        {
            #region private-field-section

            /// <summary>
            /// Started from OnPrintingStarted, that is from the document's BeginPrint; cancellation
            /// stops iterate at its next check.
            /// </summary>
            private BackgroundWorker m_backgroundWorker = new BackgroundWorker();

            private PrintingObject m_printingObject;
            #endregion

            #region public-event-section

            public event EventHandler PrintingStarted;

            public event EventHandler PrintingEnded;

            public event NotifyInformationEventHandler InformationChanged;

            #endregion

            #region private-property-section

            /// <summary>
            /// True from fireStartedEvent until fireEndedEvent; while it is true, the
            /// PrintingObject setter throws.
            /// </summary>
            public bool IsPrinting { get; private set; }

            public PrintDocument PrintDocument
            {
                get
                {
                    if (m_printingObject != null)
                    {
                        return m_printingObject.PrintDocument;
                    }
                    return null;
                }
            }

            internal PrintingObject PrintingObject
            {
                get { return m_printingObject; }
                // Rejects any change while printing, then moves the four event subscriptions to
                // the new object. It also sets the watermark text that PrintingObject shows when a
                // position was not calculated or validated successfully.
                private set
                {
                    if (IsPrinting)
                        throw new InvalidOperationException();

                    if (value != this.PrintingObject)
                    {
                        if (this.PrintingObject != null)
                        {
                            m_printingObject.PrintingStarted -= this.OnPrintingStarted;
                            m_printingObject.InformationChanged -= this.OnInformationChanged;
                            m_printingObject.PrintingEnded -= OnPrintingEnded;
                            m_printingObject.CancelEvent -= OnPrintingCanceled;
                        }

                        m_printingObject = value;

                        if (this.PrintingObject != null)
                        {
                            m_printingObject.PrintingStarted += OnPrintingStarted;
                            m_printingObject.InformationChanged += this.OnInformationChanged;
                            m_printingObject.PrintingEnded += OnPrintingEnded;
                            m_printingObject.CancelEvent += OnPrintingCanceled;
                            m_printingObject.PageFrame.WaterMarkText = PrintOptionResource.NotSuccessful;
                        }
                    }
                }
            }

            /// <summary>
            /// When true, fireInformationChangedEvent stays silent and a test writer is looked up.
            /// </summary>
            private bool IsTestRecord { get; set; }

            private ITestWriterService TestWriter { get; set; }

            private IServiceProvider Runtime { get; set; }

            private IList<IPosition> Positions { get; set; }

            #endregion

            #region public-ctor-section

            public PrintingControler()
            {
                m_backgroundWorker.WorkerSupportsCancellation = true;
                m_backgroundWorker.WorkerReportsProgress = true;

                m_backgroundWorker.DoWork += this.OnDoWork;
                m_backgroundWorker.RunWorkerCompleted += this.OnRunWorkerCompleted;
            }

            /// <summary>
            /// The PrintingObject gets the same provider, so its IPrinting lookups use the services
            /// from the configuration section.
            /// </summary>
            public PrintingControler(IServiceProvider runtime, IList<IPosition> positions)
                : this()
            {
                this.Runtime = runtime;
                this.Positions = positions;
                this.PrintingObject = new PrintingObject();
                this.PrintingObject.ServiceContainer = runtime;
            }

            public PrintingControler(IServiceProvider runtime, IList<IPosition> positions, bool isTestRecord)
                : this(runtime, positions)
            {
                this.IsTestRecord = isTestRecord;

                if (isTestRecord)
                {
                    // The handler attached here is removed again in fireEndedEvent.
                    this.TestWriter = this.Runtime.GetService(typeof(ITestWriterService)) as ITestWriterService;

                    if (this.TestWriter != null)
                    {
                        this.TestWriter.WriteTest += this.OnWriteTest;
                    }
                }
            }

            #endregion

            #region delegate-ctor-section

            private delegate void FireInformationEventHandler(string info);
            private delegate void FirePrintingEventHandler();

            #endregion
            #region private-method-section

            #region private-dispose-method-section

            /// <summary>
            /// Requests cancellation and pumps messages until the worker stops, then releases the
            /// printing object and the provider. The PrintingObject setter throws while IsPrinting
            /// is true, so this relies on fireEndedEvent having run first. The provider is disposed
            /// here, which is why the outer service refreshes its configuration section afterwards.
            /// </summary>
            public void Dispose()
            {
                while (m_backgroundWorker.IsBusy)
                {
                    m_backgroundWorker.CancelAsync();
                    MergedPrintingService.DoEvents();
                }

                if (this.PrintingObject != null)
                    this.PrintingObject.Dispose();

                this.TestWriter = null;
                this.PrintingObject = null;
                this.Positions = null;

                if (typeof(IDisposable).IsAssignableFrom(Runtime.GetType()))
                    ((IDisposable)Runtime).Dispose();

                Runtime = null;
            }

            #endregion

            #region public-cancel-section

            /// <summary>
            /// The worker is cancelled directly, and again through the CancelEvent that
            /// PrintingObject.Cancel raises.
            /// </summary>
            public void Cancel()
            {
                if (m_backgroundWorker.IsBusy)
                    m_backgroundWorker.CancelAsync();
                this.PrintingObject.Cancel();
            }

            #endregion

            #region private-event-handler-section

            /// <summary>
            /// The document's BeginPrint leads here, so the worker starts only once printing has
            /// begun.
            /// </summary>
            private void OnPrintingStarted(object sender, EventArgs e)
            {
                start();
            }

            private void OnInformationChanged(object sender, NotifyInformationEventArgs args)
            {
                fireInformationChangedEvent(args.Info);
            }

            private void OnPrintingEnded(object sender, EventArgs e)
            {
                fireEndedEvent();
            }

            /// <summary>
            /// Raised by PrintingObject.Cancel, including when EndPrint reports a cancelled print
            /// job.
            /// </summary>
            private void OnPrintingCanceled(object sender, EventArgs e)
            {
                m_backgroundWorker.CancelAsync();
                fireInformationChangedEvent("Canceled.");
            }

            /// <summary>
            /// Runs iterate on the worker thread; the argument is the controller that start passes
            /// in.
            /// </summary>
            private void OnDoWork(object sender, DoWorkEventArgs e)
            {
                var controler = e.Argument as PrintingControler;
                if (controler != null)
                    controler.iterate();
            }

            /// <summary>
            /// Clearing Position sets the printing object's IsWaiting and IsPrinting to false, so a
            /// PrintPage handler still waiting for a position is released once iterate has returned
            /// or been cancelled.
            /// </summary>
            private void OnRunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
            {
                this.PrintingObject.Position = null;
            }

            private void OnWriteTest(object sender, EventArgs args)
            {
            }

            #endregion

            #region background-method-section

            /// <summary>
            /// Stops any earlier run first, then starts the worker only if the printing object was
            /// not cancelled; fireStartedEvent sets IsPrinting before the worker begins.
            /// </summary>
            private void start()
            {
                while (m_backgroundWorker.IsBusy)
                {
                    m_backgroundWorker.CancelAsync();
                    MergedPrintingService.DoEvents();
                }

                if (this.PrintingObject.IsCanceled == false)
                {
                    fireStartedEvent();
                    m_backgroundWorker.RunWorkerAsync(this);
                }
            }

            /// <summary>
            /// Processes positions one at a time on the worker thread. For each one, a clone
            /// becomes the view model, its design code is applied and the calculation runs. The
            /// loop then waits until PrintPage is blocked waiting, hands it the clone and waits
            /// until that position's pages are done. Every wait checks for cancellation and returns
            /// at once when it is pending.
            /// </summary>
            public void iterate()
            {
                IViewController controller = this.Runtime.GetService<IViewController>();
                ICalculation service = this.Runtime.GetService<ICalculation>();
                IDesignCodeService designSevice = this.Runtime.GetService<IDesignCodeService>();

                var validatingController = this.Runtime.GetService<IValidatingController>();

                controller.Enabled = true;

                foreach (IPosition position in this.Positions)
                {
                    IPosition modelPosition;
                    // The clone, not the listed position, is calculated and printed.
                    modelPosition = position.Clone();

                    if (m_backgroundWorker.CancellationPending)
                        return;

                    fireInformationChangedEvent("---------------");
                    fireInformationChangedEvent("Start Position " + modelPosition.Name);

                    fireInformationChangedEvent(string.Empty);

                    fireInformationChangedEvent("Set Position " + modelPosition.Name + " as Model");
                    controller.Model = (IModel)modelPosition;

                    designSevice.SetCodeAsString(modelPosition.GeneralStatements.DesignCode);

                    service.Start();

                    while (service.IsBusy)
                    {
                        if (m_backgroundWorker.CancellationPending)
                            return;
                        fireInformationChangedEvent("Calculating");
                        MergedPrintingService.DoEvents();
                    }

                    fireInformationChangedEvent(modelPosition.Name + " calculated");

                    // IsWaiting becomes true only inside PrintingObject.wait, which PrintPage
                    // calls, so a position is never handed over before the page handler is ready
                    // for it.
                    while (this.PrintingObject.IsWaiting == false)
                    {
                        if (m_backgroundWorker.CancellationPending)
                            return;
                        fireInformationChangedEvent("Doesn't wait");
                        MergedPrintingService.DoEvents();
                    }

                    // Tells PrintPage whether to request another page after this position. With
                    // three positions, index 0 gives 1 < 3, which is true, and index 2 gives 3 <
                    // 3, which is false and ends the document.
                    this.PrintingObject.HasNextPosition = this.Positions.IndexOf(position) + 1 < this.Positions.Count;
                    fireInformationChangedEvent("HasNextPosition: " + this.PrintingObject.HasNextPosition.ToString());

                    if (m_backgroundWorker.CancellationPending)
                        return;

                    // Setting Position initialises the printing item and clears IsWaiting, which
                    // releases the blocked PrintPage handler.
                    this.PrintingObject.Position = modelPosition;
                    // The watermark is shown when the calculation status is not OK or validation
                    // reports NotOK.
                    this.PrintingObject.PageFrame.WaterMarkVisible = service.Status.OK == false || validatingController.Status == Status.NotOK ? true : false;

                    MergedPrintingService.DoEvents();
                    // IsPrinting stays true until a PrintPage call reports no more pages for this
                    // position.
                    while (this.PrintingObject.IsPrinting == true)
                    {
                        if (m_backgroundWorker.CancellationPending)
                            return;
                        fireInformationChangedEvent("IsPrinting");
                        MergedPrintingService.DoEvents();
                    }

                    fireInformationChangedEvent(string.Empty);

                    fireInformationChangedEvent("End Position " + modelPosition.Name);
                    fireInformationChangedEvent("---------------");
                    fireInformationChangedEvent(Environment.NewLine);
                    fireInformationChangedEvent(Environment.NewLine);
                }
            }


            #endregion

            #region private-fireevent-section

            private void fireStartedEvent()
            {
                this.IsPrinting = true;

                if (this.PrintingStarted != null)
                {
                    this.PrintingStarted(this, EventArgs.Empty);
                }
            }

            /// <summary>
            /// Also detaches the test writer handler attached in the constructor before notifying
            /// listeners.
            /// </summary>
            private void fireEndedEvent()
            {
                IsPrinting = false;

                if (TestWriter != null)
                    TestWriter.WriteTest -= OnWriteTest;

                if (this.PrintingEnded != null)
                {
                    this.PrintingEnded(this, EventArgs.Empty);
                }
            }

            /// <summary>
            /// Messages are dropped whenever IsTestRecord is true.
            /// </summary>
            private void fireInformationChangedEvent(string info)
            {
                if (this.InformationChanged != null && this.IsTestRecord == false)
                {
                    this.InformationChanged(this, new NotifyInformationEventArgs(info));
                }
            }

            #endregion

            #endregion
        }

        #endregion

        #region private-printingobject-class-section
        /// <summary>
        /// Provide printing for one sheet
        /// </summary>
        class PrintingObject : IPrintingObject, IDisposable

        {
            /// <summary>
            /// Subject passed to the printing item's Init for every position.
            /// </summary>
            private static readonly EPrintSubject PRINT_SUBJECT = EPrintSubject.Figure2D;

            #region private-field-section

            private PrintDocument m_printDocument;

            private IPosition m_position;

            /// <summary>
            /// Holds the margins that the constructor applies to the document and passes to the
            /// page frame.
            /// </summary>
            SellaVia.Print_PHYSICAL m_printer = new SellaVia.Print_PHYSICAL();

            private object m_lock = new object();

            #endregion

            #region public-event-section

            public event EventHandler PrintingStarted;

            public event EventHandler PrintingEnded;

            public event NotifyInformationEventHandler InformationChanged;

            public event EventHandler CancelEvent;

            #endregion

            #region private-property-section

            public bool IsPrinting { get; private set; }

            private IServiceProvider m_serviceContainer;
            internal IServiceProvider ServiceContainer
            {
                [DebuggerStepThrough]
                get { return m_serviceContainer; }
                // Null is ignored, so Dispose leaves the previous provider in place; a new
                // non-null provider replaces it.
                set
                {
                    if (value != this.ServiceContainer)
                    {
                        if (value != null)
                        {
                            this.m_serviceContainer = value;
                        }
                    }
                }
            }

            /// <summary>
            /// Resolved on every access, so it depends on ServiceContainer having been set, as the
            /// controller does right after construction.
            /// </summary>
            private IPrinting PrintingItem
            {
                [DebuggerStepThrough]
                get
                {
                    return this.ServiceContainer.GetService<IPrinting>();
                }
            }

            /// <summary>
            /// True only while PrintPage is blocked in wait; the Position setter clears it.
            /// </summary>
            internal bool IsWaiting { get; private set; }

            internal bool IsCanceled { get; private set; }

            /// <summary>
            /// Set by iterate before each position; PrintPage copies it into HasMorePages when a
            /// position's pages are done.
            /// </summary>
            internal bool HasNextPosition { get; set; }

            internal IPrintOption PrintOptions { get; set; }

            internal SellaVia.IStructureProject Project { get; set; }


            public PageFrame PageFrame { get; private set; }

            public PrintDocument PrintDocument
            {
                [DebuggerStepThrough]
                get
                {
                    return m_printDocument;
                }
                // Moves the BeginPrint, PrintPage and EndPrint subscriptions to the new document,
                // so setting it to null in Dispose detaches them.
                private set
                {
                    if (value != PrintDocument)
                    {
                        if (PrintDocument != null)
                        {
                            m_printDocument.BeginPrint -= this.OnBeginPrint;
                            m_printDocument.PrintPage -= this.OnPrintPage;
                            m_printDocument.EndPrint -= this.OnEndPrint;
                        }
                        
                        m_printDocument = value;

                        if (PrintDocument != null)
                        {
                            m_printDocument.BeginPrint += this.OnBeginPrint;
                            m_printDocument.PrintPage += this.OnPrintPage;
                            m_printDocument.EndPrint += this.OnEndPrint;
                        }
                    }
                }
            }

            public IPosition Position
            {
                [DebuggerStepThrough]
                get { return m_position; }
                // Each non-null assignment restarts page numbering at 1 and initialises the
                // printing item for the new position. Every assignment clears IsWaiting, which
                // releases wait, and IsPrinting becomes true exactly when a position was given.
                set
                {
                    m_position = value;

                    if (this.Position != null)
                    {
                        PageFrame.Page = 1;
                        ((IMergedPrintingItem)PrintingItem).Init(this.Position,PRINT_SUBJECT, PrintOptions, PageFrame);
                    }

                    IsWaiting = false;
                    IsPrinting = this.Position != null;
                }
            }

            #endregion

            #region public-ctor-section

            /// <summary>
            /// The alternative default printer is used only when its name matches an installed
            /// printer. Margins come from settings, with defaults of 25, 10, 10 and 20, and a saved
            /// paper size is applied only when the printer offers one with exactly that name.
            /// </summary>
            public PrintingObject()
            {
                this.PrintDocument = new PrintDocument();

                IOptionsService opts = HIT.Services.ApplicationServices.getSingletonService<IOptionsService>();

                if (opts != null && opts.AlternativeDefaultPrinter != null && !String.IsNullOrEmpty(opts.AlternativeDefaultPrinter.Value))
                    foreach (string strPrinter in PrinterSettings.InstalledPrinters)
                        if (strPrinter == opts.AlternativeDefaultPrinter.Value)
                        {
                            PrintDocument.PrinterSettings.PrinterName = strPrinter;
                            break;
                        }
                

                this.PageFrame = new PageFrame();

                m_printer.Margins.Left = SellaVia.Setting.GetValue<int>("Margins", "Left", 25);
                m_printer.Margins.Right = SellaVia.Setting.GetValue<int>("Margins", "Right", 10);
                m_printer.Margins.Top = SellaVia.Setting.GetValue<int>("Margins", "Top", 10);
                m_printer.Margins.Bottom = SellaVia.Setting.GetValue<int>("Margins", "Bottom", 20);

                var paperSizeName = Setting.GetValue<string>("Margins", "PaperSize", string.Empty);
                if( paperSizeName.Length > 0 )
                {
                    foreach( DrawingPaper paperType in PrintDocument.PrinterSettings.PaperSizes )
                    {
                        if( paperType.PaperName.Equals( paperSizeName ) )
                        {
                            PrintDocument.DefaultPageSettings.PaperSize = paperType;
                            break;
                        }
                    }
                }

                m_printer.SetDefaultMarginBounds(ref m_printDocument);

                PageFrame.Init(m_printer,new System.Drawing.Font("Arial", 9.0f));

            }

            #endregion

            #region delegate-ctor-section

            private delegate void FireInformationEventHandler(string info);
            private delegate void FirePrintingEventHandler();

            #endregion

            #region private-dispose-section

            /// <summary>
            /// Detaches the document's events by clearing PrintDocument; ServiceContainer ignores
            /// null and keeps its value.
            /// </summary>
            public void Dispose()
            {
                PageFrame = null;
                PrintDocument = null;
                ServiceContainer = null;
            }

            #endregion

            #region public-cancel-sectoion

            /// <summary>
            /// Marks the object as cancelled, which stops later pages from drawing and keeps the
            /// controller from starting again, then notifies the controller through CancelEvent.
            /// </summary>
            public void Cancel()
            {
                IsCanceled = true;

                if (CancelEvent != null)
                    CancelEvent(this, EventArgs.Empty);
            }

            #endregion

            #region event-handler-section

            /// <summary>
            /// Runs at the start of each print job. It triggers the controller's start only when
            /// not cancelled, then resets the side counter and sets the project and address on the
            /// page frame.
            /// </summary>
            private void OnBeginPrint(object sender, PrintEventArgs e)
            {
                if (IsCanceled == false)
                    fireStartedEvent();

                PageFrame.Data_Project = Project;

                PrintDocument.DocumentName = "HIT (DALNONO)";
                PrintDocument.PrinterSettings.MaximumPage = 1;

                m_sideCounter = 0;

                SetAddressText();

            }

            private int m_sideCounter;

            /// <summary>
            /// Called once per page. When no position is being printed, it blocks in wait until
            /// iterate supplies one. After drawing, IsPrinting follows the item's HasMorePages;
            /// when the position is finished, HasMorePages is replaced by HasNextPosition, so the
            /// print job asks for another page only if another position follows.
            /// </summary>
            private void OnPrintPage(object sender, PrintPageEventArgs e)
            {
                if (this.IsPrinting == false)
                { wait(); }

                if (this.Position != null && IsCanceled == false)
                {
                    IsPrinting = true;

                    fireInformationChangedEvent("Printing Position" + this.Position.Name);

                    // Example: prefix "S", start number 1 and an empty suffix give "S1" on the
                    // first page of the job and "S2" on the second, since m_sideCounter counts the
                    // pages drawn since BeginPrint.
                    var sideText = this.PrintOptions.PrintSideNotation.Enabled ? $"{ this.PrintOptions.PrintSideNotation.SidePreFix }{ this.PrintOptions.PrintSideNotation.SideStartNumber + m_sideCounter}{ this.PrintOptions.PrintSideNotation.SideSuffix }" : string.Empty;

                    PageFrame.Draw(e.Graphics, sideText, this.Position.Name);
                    PageFrame.OutTextWatermark(e.Graphics);
                    m_sideCounter++;
                    ((IMergedPrintingItem)PrintingItem).Print(this, e);
                    IsPrinting = e.HasMorePages;
                }

                if (IsPrinting == false)
                    e.HasMorePages = this.HasNextPosition;
            }

            /// <summary>
            /// A cancelled job also raises CancelEvent; the end event then reaches the controller,
            /// which clears IsPrinting and notifies the service.
            /// </summary>
            private void OnEndPrint(object sender, PrintEventArgs e)
            {
                if (e.Cancel)
                    this.Cancel();

                fireEndedEvent();
            }

            #endregion

            #region private-fire-event-section

            private void fireStartedEvent()
            {
                if (PrintingStarted != null)
                    PrintingStarted(this, EventArgs.Empty);
            }

            private void fireEndedEvent()
            {
                if (PrintingEnded != null)
                    PrintingEnded(this, EventArgs.Empty);
            }

            private void fireInformationChangedEvent(string info)
            {
                if (InformationChanged != null)
                    InformationChanged(this, new NotifyInformationEventArgs(info));
            }

            #endregion

            #region private-method-section

            /// <summary>
            /// Pumps messages until the Position setter, called from iterate, sets IsWaiting back
            /// to false; no other code in this class ends the loop.
            /// </summary>
            private void wait()
            {
                IsWaiting = true;

                do
                {
                    MergedPrintingService.DoEvents();
                } while (IsWaiting == true);
            }

            /// <summary>
            /// Uses the contact whose CountryID matches PrintOptions.Address, falls back to the
            /// "DE" entry, and leaves the text empty when neither exists.
            /// </summary>
            private void SetAddressText()
            {

                System.Collections.Generic.List<IContactData> countryEntries = SellaVia.Contact.DalnonoContact.CountryContacts.Countries;

                var address = countryEntries.Where(n => n.CountryID == this.PrintOptions.Address).FirstOrDefault();

                if (address == null)
                {
                    address = countryEntries.Where(n => n.CountryID == "DE").FirstOrDefault();
                    PageFrame.TextDALNONO_LANLADEX = address != null ? address.Address : string.Empty;
                }
                else
                    PageFrame.TextDALNONO_LANLADEX = address.Address;
            }

            #endregion

        }

        #endregion
    }
}
