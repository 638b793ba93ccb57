/*
 * Adds a net generator that works separately from the mesh rebuild. A property change hands the
 * contour from getContour to the INetGen and starts it, and the mesh is rebuilt only once the
 * generator reports Finished. A busy run is cancelled and waited out by pumping messages before a
 * new one starts. A failed or empty run is retried once with its openings cleared. The openings
 * list is kept in step with Count, whose changes start a new run.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows;
using System.Windows.Media.Media3D;
using System.Windows.Media.Animation;
using System.Windows.Threading;
using System.Diagnostics;
using SellaVia.Measurement;
using SellaVia.Math;
using SellaVia.NetGen;

namespace HIT.Graphics3D
{
    abstract class MeshNetGeneratorBase : MeshGeneratorBase
    {
        #region Constructor

        protected MeshNetGeneratorBase()
        {
            // Finished drives the rebuild, so this handler has to be attached before any run
            // starts.
            m_netGen.Finished += OnNetGenFinished;
            m_netGen.StepDistance = 300;
        }

        #endregion

        #region Protected Fields

        /// <summary>
        /// 内缝生成器
        /// </summary>
        protected INetGen m_netGen = NetGenFactory.GetNewNetGen();

        #region Openings

        protected List<List<PointD>> m_openings = new List<List<PointD>>();

        /// <summary>
        /// Set once the fallback run has been started, so a second failure does not retry again;
        /// reset before each fresh run.
        /// </summary>
        private bool m_retried;

        public event System.EventHandler Triangulated;

        #endregion

        #endregion

        #region Dependency Property

        #region OpeningsCount

        /// <summary>
        /// Registered under the name Count, with PropertyChanged as callback and Validate rejecting
        /// negatives. WPF calls the callback only when the value actually changes, so an operation
        /// that leaves the count the same starts no run.
        /// </summary>
        public static readonly DependencyProperty OpeningsCountProperty =
            DependencyProperty.Register("Count", typeof(int), typeof(MeshNetGeneratorBase), new PropertyMetadata(0, PropertyChanged), Validate);

        /// <summary>
        /// 开孔数量
        /// </summary>
        public int Count
        {
            get { return (int)GetValue(OpeningsCountProperty); }
            private set { SetValue(OpeningsCountProperty, value); }
        }

        #endregion

        #endregion

        #region Method

        /// <summary>
        /// 循环处理消息
        /// </summary>
        [DebuggerStepThrough]
        protected void DoEvents()
        {
            if (Application.Current != null)
            {
                // Invoking an empty delegate at Background priority blocks until the dispatcher
                // has handled the higher-priority work already queued; without a WPF application
                // the WinForms message pump is used instead.
                Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, new ThreadStart(delegate { }));
            }
            else
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }

        protected static bool Validate(object obj)
        {
            return (int)obj >= 0;
        }
        /// <summary>
        /// 轮廓生成函数(根据属性取值)
        /// </summary>
        /// <param name="netGenerator"></param>
        /// <returns></returns>
        protected abstract List<PointD> getContour(INetGen netGenerator);

        #region Method - NetGen
        protected virtual void OnNetGenFinished(object sender, EventArgs e)
        {
            // If the run failed, was cancelled or produced no triangles, it retries with the plain
            // contour and all openings cleared. If that run also yields nothing, no further retry
            // is made until the next change.
            if (m_netGen.HasErrors || m_netGen.IsCanceled || m_netGen.TraingleIndices.Count == 0)
            {
                if (!m_retried)
                {
                    m_retried = true;
                    m_netGen.Openings.Clear();
                    m_netGen.Contour = getContour(m_netGen);
                    m_netGen.Start();
                }
            }
            else
            {
                // Finished may arrive on another thread, while the mesh belongs to this object's
                // thread, so the base rebuild is run there and waited for.
                if (CheckAccess())
                {
                    // Calls the base method directly, because the override would start the
                    // generator again. The args are a default value, so Triangulate cannot tell
                    // which property changed.
                    base.PropertyChanged(default(DependencyPropertyChangedEventArgs));
                }
                else
                {
                    Dispatcher.Invoke(DispatcherPriority.Background, new Action<DependencyPropertyChangedEventArgs>(base.PropertyChanged), default(DependencyPropertyChangedEventArgs));
                }
                // Raised after the mesh has been updated, on the thread that delivered Finished.
                if (Triangulated != null)
                {
                    Triangulated(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// 当属性更新时
        /// </summary>
        /// <param name="e"></param>
        protected override void PropertyChanged(DependencyPropertyChangedEventArgs e)
        {
            // With AutoRefresh false, changes are ignored and the current mesh stays as it is.
            if (AutoRefresh)
            {
                m_netGen.Contour = getContour(m_netGen);
                if (m_netGen.IsBusy)
                {
                    m_netGen.Cancel();
                    // The cancelled run has to stop before Start is called again. Pumping messages
                    // while waiting lets queued dispatcher work run, such as a Finished handler
                    // invoking back onto this thread.
                    while (m_netGen.IsBusy)
                    {
                        DoEvents();//防止死循环
                    }
                }
                m_retried = false;
                m_netGen.Start();
            }
        }
        #endregion

        #region Method - Openings

        /// <summary>
        /// 添加开孔
        /// </summary>
        /// <param name="opening"></param>
        public virtual void OpeningsAdd(List<PointD> opening)
        {
            m_openings.Add(opening);
            Count = m_openings.Count;
        }
        /// <summary>
        /// 将指定的开孔坐标列表从此轮廓集合中移除
        /// </summary>
        /// <param name="opening"></param>
        public virtual void OpeningsRemove(List<PointD> opening)
        {
            // Matches by reference, as List<PointD> does not override Equals; removing a list that
            // is not present leaves Count unchanged and starts no run.
            m_openings.Remove(opening);
            Count = m_openings.Count;
        }
        /// <summary>
        /// 移除指定索引处的开孔
        /// </summary>
        /// <param name="index"></param>
        public void OpeningsRemove(int index)
        {
            // RemoveAt throws ArgumentOutOfRangeException for an index outside the list.
            m_openings.RemoveAt(index);
            Count = m_openings.Count;
        }
        /// <summary>
        /// 清空该开孔
        /// </summary>
        public void OpeningsClear()
        {
            m_openings.Clear();
            Count = m_openings.Count;
        }
        #endregion

        #endregion
    }
}
