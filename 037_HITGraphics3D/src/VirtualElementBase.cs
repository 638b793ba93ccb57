/*
 * Abstract base for the virtual 3D elements. It keeps a view controller and the HitPosition model
 * read from it, and leaves X, Y and Z to subclasses. Both constructors call Refresh, so the
 * position is loaded at construction and can be reloaded later by calling Refresh again.
 */
using SellaVia.Common;
using HIT.Project;
using HIT.Services;
using FentaVan.Extensions;

namespace HIT.Graphics3D
{
    public abstract class VirtualElementBase
    {
        private IViewController _viewController;
        protected HitPosition _position;

        protected VirtualElementBase() : base()
        {
            _viewController = ApplicationServices.getSingletonService<IViewController>();
            Refresh();
        }

        protected VirtualElementBase(IViewController viewController) : base()
        {
            _viewController = viewController.ThrowIfNull(nameof(viewController));
            Refresh();
        }

        public HitPosition Position
        {
            get
            {
                return _position;
            }
            set
            {
                _position = value;
            }
        }

        public abstract double X { get; }
        public abstract double Y { get; }
        public abstract double Z { get; }

        public void Refresh()
        {
            // Without a controller the current position is left unchanged. A model that is not a
            // HitPosition makes the cast throw.
            if (_viewController != null)
                _position = (HitPosition)_viewController.Model;
        }
    }
}
