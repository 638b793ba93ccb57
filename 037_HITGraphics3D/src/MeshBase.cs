/*
 * Links property changes to a background mesh generator. A changed property other than Geometry is
 * buffered. With AutoRefresh on, any running generation is cancelled and waited out, the subclass
 * writes a new contour, and generation restarts. When the generator reports success with at least
 * one triangle, the buffered change is replayed through the base handler and Triangulated is
 * raised. CreateTriangle appends one flat-shaded triangle for the subclasses.
 */
using SellaVia.NetGen;
using System;
using System.Threading;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Windows.Threading;

namespace HIT.Graphics3D
{
    abstract class MeshBase : MeshGeneratorBase
    {
        #region Members
        public delegate void TriangulatedEventHandler(object sender, EventArgs e);
        public event TriangulatedEventHandler Triangulated;
        protected INetGen _netGen;
        private DependencyPropertyChangedEventArgs _buffer;
        private bool _autoRefresh;
        #endregion

        #region Ctor
        public MeshBase()
        {
            _netGen = NetGenFactory.GetNewNetGen();
            _netGen.Finished += new FinishedEventHandler(_netGen_Finished);
            _netGen.StepDistance = 100;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Switching AutoRefresh on replays the last change buffered while it was off, so a batch
        /// of edits starts one generation instead of several.
        /// </summary>
        public override bool AutoRefresh
        {
            get
            {
                return _autoRefresh;
            }
            set
            {
                if (_autoRefresh != value)
                {
                    _autoRefresh = value;
                    if (value)
                    {
                        OnPropertyChanged(_buffer);
                    }
                }
            }
        }
        #endregion
        #region Protected Functions
        protected override void OnPropertyChanged(
                DependencyPropertyChangedEventArgs e)
        {
            // Changes to GeometryProperty are neither buffered nor allowed to start the generator.
            if (e.Property != GeometryProperty)
            {
                _buffer = e;
                if (_autoRefresh)
                {
                    if (_netGen.IsBusy)
                    {
                        _netGen.Cancel();
                        // Spins on DoEvents until the generator stops, so SetContour never changes
                        // the contour of a generation that is still running.
                        while (_netGen.IsBusy)
                            DoEvents();
                    }
                    SetContour(e);
                    _netGen.Start();
                }
            }
        }
        protected abstract void SetContour(DependencyPropertyChangedEventArgs e);
        public static void CreateTriangle(Point3D a, Point3D b, Point3D c, bool showsFront,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Vertices are never shared: each triangle appends three new ones with one common
            // normal. Passing showsFront false stores them as c, b, a, which reverses the winding
            // before the normal is computed from the stored order.
            int fullIndex = vertices.Count;
            if (showsFront)
            {
                vertices.Add(a);
                vertices.Add(b);
                vertices.Add(c);
            }
            else
            {
                vertices.Add(c);
                vertices.Add(b);
                vertices.Add(a);
            }
            Vector3D normal = CalculateNormal(vertices[fullIndex],
                                    vertices[fullIndex + 1], vertices[fullIndex + 2]);
            normals.Add(normal);
            normals.Add(normal);
            normals.Add(normal);
            indices.Add(fullIndex);
            indices.Add(fullIndex + 1);
            indices.Add(fullIndex + 2);
        }

        protected void DoEvents()
        {
            // Invoking an empty delegate at Background priority returns only after the dispatcher
            // has handled queued work of higher priority; without a WPF Application, the Windows
            // Forms pump is used instead.
            if (System.Windows.Application.Current != null)
            {
                System.Windows.Application.Current.Dispatcher.Invoke(
                                            DispatcherPriority.Background,
                                            (ThreadStart)delegate { });
            }
            else
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }
        #endregion

        #region Event Handling
        private void _netGen_Finished(object sender, EventArgs e)
        {
            // Failed, cancelled or empty runs leave the current geometry unchanged.
            if (!_netGen.HasErrors && !_netGen.IsCanceled && _netGen.TraingleIndices.Count > 0)
            {
                // AutoRefresh is switched off around the base call, so any OnPropertyChanged call
                // made while it runs is only buffered and cannot restart the generator; the old
                // value is restored afterward.
                var temp = _autoRefresh;
                _autoRefresh = false;
                base.OnPropertyChanged(_buffer);
                _autoRefresh = temp;
                if (Triangulated != null)
                {
                    Triangulated(this, EventArgs.Empty);
                }
            }
        }
        #endregion
    }
}
