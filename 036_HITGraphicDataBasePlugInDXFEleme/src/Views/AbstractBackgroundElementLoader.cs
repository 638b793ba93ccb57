using System.ComponentModel;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    /// <summary>
    /// An element list that loads its elements on a BackgroundWorker when the host sets the database;
    /// the worker's result becomes the source of Elements.
    /// </summary>
    public abstract class AbstractBackgroundElementLoader : AbstractElementViewModel
    {
        private readonly BackgroundWorker m_worker;
        private string m_dataBase;
        private object m_pendingArgument;
        private bool m_hasPending;

        protected AbstractBackgroundElementLoader()
        {
            m_worker = new BackgroundWorker { WorkerReportsProgress = true, WorkerSupportsCancellation = true };
            m_worker.DoWork += OnElementsLoading;
            m_worker.RunWorkerCompleted += OnWorkerCompleted;
        }

        /// <summary>Whether setting DataBase starts a new load.</summary>
        public bool ReRunOnDatabaseChange { get; set; }

        /// <summary>The database of the elements and of the filter's choices.</summary>
        public override string DataBase
        {
            set
            {
                m_dataBase = value;
                Filter.DataBase = value;
                if (ReRunOnDatabaseChange)
                {
                    RunWorkerAsync(GetRunArgument());
                }
            }
        }

        /// <summary>The argument of a load: the database path.</summary>
        protected virtual object GetRunArgument()
        {
            return m_dataBase;
        }

        /// <summary>Starts a load; a running one is cancelled and this one starts after it.</summary>
        protected void RunWorkerAsync(object argument)
        {
            if (m_worker.IsBusy)
            {
                m_pendingArgument = argument;
                m_hasPending = true;
                m_worker.CancelAsync();
            }
            else
            {
                m_worker.RunWorkerAsync(argument);
            }
        }

        protected abstract void OnElementsLoading(object sender, DoWorkEventArgs e);

        protected virtual void OnElementsLoaded(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error == null && !e.Cancelled)
            {
                Elements.Source = e.Result;
            }
        }

        private void OnWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            OnElementsLoaded(sender, e);
            if (m_hasPending)
            {
                m_hasPending = false;
                m_worker.RunWorkerAsync(m_pendingArgument);
            }
        }

        /// <summary>Reports a percentage to the worker whenever it changes.</summary>
        public sealed class AutoNotifyPercent
        {
            private readonly BackgroundWorker m_worker;
            private int m_percent = -1;

            public AutoNotifyPercent(BackgroundWorker worker)
            {
                m_worker = worker;
            }

            public int ProgressPercent
            {
                get { return m_percent; }
                set
                {
                    if (m_percent != value)
                    {
                        m_percent = value;
                        m_worker.ReportProgress(value);
                    }
                }
            }
        }
    }
}
