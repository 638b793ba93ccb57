/*
 * Builds a 3D view of a reinforcement bar as a stack of meshes along Y, one TensionBarPartScMesh
 * per bar part, with each mesh's inner radii taken from its neighbouring straight parts. Changes
 * to Parts, Parts3D or Length lead in OnPropertyChanged to Refresh, which empties Parts3D and
 * refills it through AddParts. A CollectionChanged handler keeps the model in step with Parts3D by
 * adding and removing wrappers as the collection changes. As a result, the meshes shown follow
 * Parts3D and are never added to the model directly.
 */
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Data.Graphic.Sc;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Collections.ObjectModel;
using HIT.Contract.Sc;

namespace HIT.Graphics3D
{
    class TensionBarSc3D : AGraphic3DBase
    {
        #region Public Constructors

        /// <summary>
        /// Default constructor
        /// </summary>
        public TensionBarSc3D()
        {
            // The collection must exist before AddParts runs, because AddParts adds to it without
            // a null check.
            Parts3D = new ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>();
        }

        /// <summary>
        /// Constructs a TensionBarSc3D object from a reinforcement bar.
        /// </summary>
        /// <param name="bar">bar</param>
        public TensionBarSc3D(IScReinforcementBar bar)
            : this()
        {
            // A null bar leaves Length, Diameter and Parts at their defaults.
            if (bar == null) return;

            //设置模型的长度和直径
            double length = 0;
            double diameter = 0;
            // The largest Diameter among the bar's parts, still in millimetres until it is
            // converted below.
            diameter = bar.BarParts.Max(n=>n.Diameter);
            Length =MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(length, Linear.mm, LinearUnit);
            // Diameter is assigned before Parts, so any rebuild after the Parts assignment reads
            // the converted diameter in AddParts.
            Diameter = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(diameter, Linear.mm, LinearUnit);
            Parts = bar.BarParts;
        }

        #endregion

        #region Public Dependency Properties

        /// <summary>
        /// Identifies the <see cref="Parts3D"/> dependency property.
        /// </summary>
        public static readonly DependencyProperty Parts3DProperty =
            AHITObject.Register<ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>, TensionBarSc3D>(
            "Parts3D", null, AGraphic3DBase.OnPropertyChanged);

        /// <summary>
        /// Returns a collection of ITensionBar parts.
        /// </summary>
        public ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>> Parts3D
        {
            get { return (ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>)GetValue(Parts3DProperty); }
            set { SetValue(Parts3DProperty, value); }
        }

        /// <summary>
        /// Identifies the <see cref="Parts"/> dependency property.
        /// </summary>
        public static readonly DependencyProperty PartsProperty =
            AHITObject.Register<IList<IScReinforcmentBarPart>, TensionBarSc3D>(
            "Parts", null, AGraphic3DBase.OnPropertyChanged);

        /// <summary>
        /// Returns a collection of ITensionBar parts.
        /// </summary>
        public IList<IScReinforcmentBarPart> Parts
        {
            get { return (IList<IScReinforcmentBarPart>)GetValue(PartsProperty); }
            set { SetValue(PartsProperty, value); }
        }

        /// <summary>
        /// Identifies the <see cref="Length"/> dependency property key.
        /// </summary>
        public static readonly DependencyPropertyKey LengthKey =
            AHITObject.RegisterReadOnly<double, TensionBarSc3D>("Length", 0.0, AGraphic3DBase.OnPropertyChanged);

        /// <summary>
        /// Identifies the <see cref="Length"/> dependency property.
        /// </summary>
        public static readonly DependencyProperty LengthProperty = LengthKey.DependencyProperty;

        /// <summary>
        /// Read-only to callers; only this class and subclasses set it, through LengthKey. AddParts
        /// starts its downward Y layout at half of this value.
        /// </summary>
        public double Length
        {
            get { return (double)GetValue(LengthProperty); }
            protected set { SetValue(LengthKey, value); }
        }

        /// <summary>
        /// Identifies the <see cref="Diameter"/> dependency property key.
        /// </summary>
        public static readonly DependencyPropertyKey DiameterKey =
            AHITObject.RegisterReadOnly<double, TensionBarSc3D>("Diameter", 0.0, AGraphic3DBase.OnPropertyChanged);

        /// <summary>
        /// Identifies the <see cref="Diameter"/> dependency property.
        /// </summary>
        public static readonly DependencyProperty DiameterProperty = DiameterKey.DependencyProperty;

        /// <summary>
        /// Read-only to callers. A change recentres the model on X and Z instead of rebuilding the
        /// meshes.
        /// </summary>
        public double Diameter
        {
            get { return (double)GetValue(DiameterProperty); }
            protected set { SetValue(DiameterKey, value); }
        }

        #endregion

        #region Dependency Properties Event Handlers

        protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs args)
        {
            if (args.Property == Parts3DProperty)
            {
                // Unhooking the old collection stops a replaced Parts3D from still adding or
                // removing wrappers on this model.
                if (args.OldValue != null)
                    ((ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>)args.OldValue).CollectionChanged -= new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnPartsCollectionChanged);

                if (args.NewValue != null)
                {
                    ((ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>)args.NewValue).CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnPartsCollectionChanged);
                    // Refresh only runs when the new collection is non-null; a null collection
                    // stays unhooked.
                    Refresh();
                }
            }
            else if (args.Property == PartsProperty)
            {
                Refresh();
            }
            else if (args.Property == LengthProperty)
            {
                Refresh();
            }
            else if (args.Property == DiameterProperty)
            {
                var value = (double)args.NewValue;
                // For example, a Diameter of 20 gives OffsetX and OffsetZ of 10; no rebuild
                // follows.
                Center.OffsetX = value / 2;
                Center.OffsetZ = value / 2;
            }
        }

        void OnPartsCollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // Only Add and Remove are handled. Replace, Move and Reset leave the model as it is,
            // which is why Clear removes items one at a time.
            switch (e.Action)
            {
                case System.Collections.Specialized.NotifyCollectionChangedAction.Add:
                    if (e.NewItems != null)
                    {
                        foreach (MeshWrapper3D<ITensionBarPartMesh> girderPart in e.NewItems)
                            Add(girderPart);
                    }
                    break;
                case System.Collections.Specialized.NotifyCollectionChangedAction.Remove:
                    if (e.OldItems != null)
                    {
                        foreach (MeshWrapper3D<ITensionBarPartMesh> girderPart in e.OldItems)
                            Remove(girderPart);
                    }
                    break;
            }
        }

        #endregion



        #region Public Methods


        /// <summary>
        /// Refreshes the bar mesh.
        /// </summary>
        public void Refresh()
        {
            // Clearing first keeps wrappers from an earlier build from remaining in Parts3D
            // alongside the new ones.
            Clear();

            AddParts(Parts);
        }

        #endregion

        #region Private Methods

        private void Clear()
        {

            if (Parts3D != null)
            {
                while (Parts3D.Count > 0)
                {
                    // Each RemoveAt raises a Remove notification, which takes that wrapper off the
                    // model. ObservableCollection.Clear would raise only Reset, which the handler
                    // ignores.
                    Parts3D.RemoveAt(0);
                }
            }
        }

        #endregion

        #region Virtual Methods

        /// <summary>
        /// Adds a mesh for each bar part.
        /// </summary>
        /// <param name="parts"></param>
        protected virtual void AddParts(IList<IScReinforcmentBarPart> parts)
        {
            // With null parts, Parts3D stays empty after Refresh.
            if (parts != null)
            {
                var Parts3D = this.Parts3D;
                var y = Length / 2;
                for (int i = 0; i < parts.Count; i++)
                {
                    var barPart = parts[i];
                    TensionBarPartScMesh mesh = null;
                   mesh = new TensionBarPartScMesh(barPart);
                    var part = new MeshWrapper3D<ITensionBarPartMesh>(mesh, getMaterial(barPart));

                    // InnerRadius2 comes from the previous part and InnerRadius1 from the next. A
                    // missing neighbour, or one that is not straight, leaves the value unset here,
                    // and getRadius returns 0 for non-straight parts.
                    if (i > 0) { mesh.InnerRadius2 = getRadius(parts[i - 1]); }
                    if (i < parts.Count - 1) { mesh.InnerRadius1 = getRadius(parts[i + 1]); }
                    // Every part is shifted by half the bar diameter in Z.
                    part.Center.OffsetZ = -Diameter / 2;
                    // y is lowered by this part's length before it is assigned. With Length 100
                    // and straight parts of 30 and 20, the offsets are 20 and 0. A non-straight
                    // part has length 0 and so shares the previous part's offset.
                    part.Center.OffsetY = y -= getLength(barPart);
                    part.AutoRefresh = true;
                    // Adding to Parts3D raises CollectionChanged, and the handler then adds the
                    // wrapper to the model.
                    Parts3D.Add(part);
                }
            }
        }

        private Material getMaterial(IScReinforcmentBarPart part)
        {
            // A new material per part: stainless steel deep sky blue, anything else light grey.
            return new DiffuseMaterial(new SolidColorBrush(part.StainlessSteel ? Colors.DeepSkyBlue : Colors.LightGray));
        }

        /// <summary>
        /// Returns the length of a straight part, otherwise 0.
        /// </summary>
        /// <param name="part"></param>
        /// <returns></returns>
        protected virtual double getLength(IScReinforcmentBarPart part)
        {
            // Only straight parts advance the Y position; a subclass can override this method to
            // give other part types a length.
            if (part is IScReinforcementBarPartStraight)
            {
                return MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(((IScReinforcementBarPartStraight)part).Length, Linear.mm, LinearUnit);
            }
            return 0d;
        }

        /// <summary>
        /// Returns the radius of a straight part, otherwise 0.
        /// </summary>
        /// <param name="part"></param>
        /// <returns></returns>
        private double getRadius(IScReinforcmentBarPart part)
        {
            if (part is IScReinforcementBarPartStraight)
            {
                // Half of the straight part's diameter, converted from millimetres; for example,
                // 16 mm gives 8 when LinearUnit is millimetres.
                return MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(((IScReinforcementBarPartStraight)part).Diameter / 2, Linear.mm, LinearUnit);
            }
            return 0d;
        }
        #endregion
    }
}
