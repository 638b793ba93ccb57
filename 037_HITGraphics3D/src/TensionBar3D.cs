/*
 * Builds a 3D model of a tension bar as a vertical stack of part meshes. The constructor reads the
 * bar's overall length and greatest diameter, converts both from millimetres into LinearUnit, and
 * then assigns the part list. A change to Parts or Length calls Refresh, which empties Parts3D and
 * refills it with one MeshWrapper3D per part. Parts3D is observed through CollectionChanged, so
 * each wrapper added to or removed from it is passed on to this.Add or this.Remove. A Diameter
 * change only moves Center by half the diameter on X and Z and rebuilds nothing.
 */
using HIT.Contract;
using SellaVia.Measurement;
using SellaVia.Services;
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Collections.ObjectModel;
using System.Collections.Specialized;



namespace HIT.Graphics3D
{
    internal class TensionBar3D :AGraphic3DBase
    {

        #region Dependency Properties
        
                // Using a DependencyProperty as the backing store for Parts3D.  This enables animation, styling, binding, etc...
      public static readonly DependencyProperty Parts3DProperty =
          AHITObject.Register<ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>, TensionBar3D>("Parts3D", default(ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>), OnPropertyChanged);
              
                // Using a DependencyProperty as the backing store for Parts.  This enables animation, styling, binding, etc...
      public static readonly DependencyProperty PartsProperty =
          AHITObject.Register<IList<ITensionBarPart>, TensionBar3D>("Parts", default(IList<ITensionBarPart>), OnPropertyChanged);

                // Using a DependencyProperty as the backing store for Length.  This enables animation, styling, binding, etc...
      public static readonly DependencyPropertyKey LengthKey =
          AHITObject.RegisterReadOnly<double, TensionBar3D>("Length", 0, OnPropertyChanged);
                
      /// <summary>
      /// Outside callers can only read Length; it is written through LengthKey in the protected
      /// setter, and every change triggers Refresh.
      /// </summary>
      public static readonly DependencyProperty LengthProperty = LengthKey.DependencyProperty;

      #region Diameter Property

              // Using a DependencyProperty as the backing store for Diameter.  This enables animation, styling, binding, etc...
      public static readonly DependencyPropertyKey DiameterKey =
          AHITObject.RegisterReadOnly<double, TensionBar3D>("Diameter", 0, OnPropertyChanged);

      /// <summary>
      /// Public read-only view of Diameter; writes go through DiameterKey in the protected setter
      /// and do not trigger Refresh.
      /// </summary>
      public static readonly DependencyProperty DiameterProperty = DiameterKey.DependencyProperty;
              
      #endregion Diameter Property

        #endregion

        #region Constructors

        public TensionBar3D()
        {
            // Assigning the collection here runs OnPropertyChanged, which subscribes to its
            // CollectionChanged before any part is built, so the first Refresh already feeds
            // this.Add.
            this.Parts3D = new ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>();
        }

        public TensionBar3D(ITensionBar bar)
            : this()
        {
            if (bar != null)
            {

            #region Length

                double length = 0;
                double diameter = 0;


                // GetBounds fills both values by reference, but the next line replaces the
                // diameter it reports with the greatest length diameter, so only its length is
                // kept.
                bar.GetBounds(ref length, ref diameter);
                diameter = bar.GetGreatestLengthDiameter();

                // Length and Diameter are set before Parts. Setting Length refreshes while Parts
                // is still null, which only clears. AddParts later reads Diameter for each part's
                // Z offset, and a Diameter change alone does not refresh, so assigning Parts last
                // builds the stack once with both values in place.
                this.Length = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(length, Linear.mm, LinearUnit);
                this.Diameter = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(diameter, Linear.mm, LinearUnit);

                // Assigning Parts triggers Refresh, which builds the meshes; with a null bar,
                // Parts keeps its null default and Parts3D stays empty.
                this.Parts = bar.Part;

                #endregion
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// <inheritdoc />
        /// </summary>
        public ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>> Parts3D
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                return ((ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>)(this.GetValue(Parts3DProperty)));
            }
          [System.Diagnostics.DebuggerStepThrough]
          set { this.SetValue(Parts3DProperty, value); }
        }

        /// <summary>
        /// <inheritdoc />
        /// </summary>
        public IList<ITensionBarPart> Parts
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                return ((IList<ITensionBarPart>)(this.GetValue(PartsProperty)));
            }
            [System.Diagnostics.DebuggerStepThrough]
            set { this.SetValue(PartsProperty, value); }
        }

        public double Length
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {

                return ((double)(this.GetValue(LengthProperty)));
            }
          [System.Diagnostics.DebuggerStepThrough]
          protected set { this.SetValue(LengthKey, value); }
        }

        public double Diameter
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {

                return ((double)(this.GetValue(DiameterProperty)));
            }
          [System.Diagnostics.DebuggerStepThrough]
          protected set { this.SetValue(DiameterKey, value); }
        }


        #endregion

        #region Methods

        /// <summary>
        /// Dispatches on the property that changed; each handled case returns early, and any
        /// property other than these four is ignored.
        /// </summary>
        protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs args)
        {

          if (args.Property == Parts3DProperty)
          {
            // Unhooking the old collection stops a replaced Parts3D from still forwarding its Add
            // and Remove events here.
            if (args.OldValue != null)
            {
                    ((ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>)args.OldValue).CollectionChanged -= OnPartsCollectionChanged;
            }

            if (args.NewValue != null)
            {
                    ((ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>>)args.NewValue).CollectionChanged += OnPartsCollectionChanged;
              
               // Refresh runs only for a non-null new collection; after Parts3D is set to null no
               // Remove events follow, so wrappers already passed to this.Add are not passed to
               // this.Remove.
               this.Refresh();
            }

            return;
          }

    #region  PartsProperty


          if (args.Property == PartsProperty)
          {

              this.Refresh();
                
            return;
            }
    #endregion

        #region LengthProperty

          if (args.Property == LengthProperty)
            {

               this.Refresh();
                
            return;
          }

        #endregion

    #region DiameterProperty

            if (args.Property == DiameterProperty)
            {
                // Example: a diameter of 0.024 moves Center by 0.012 on X and on Z; Y is left as
                // it is.
                double diameter = (double)args.NewValue;

                Center.OffsetX = diameter/2;
                Center.OffsetZ = diameter/2;
            }
        
        #endregion

        
        }

        private void OnPartsCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Only Add and Remove are handled; Replace, Move and Reset events are ignored, which
            // is why Clear removes items one at a time.
            switch (e.Action)
            {
                case NotifyCollectionChangedAction.Add:

                    if (e.NewItems != null)
                    {
                        foreach (MeshWrapper3D<ITensionBarPartMesh> newItem in e.NewItems)
                        {
                            this.Add(newItem);
                        }
                    }
                    break;

                case NotifyCollectionChangedAction.Remove:

                    if (e.OldItems != null)
                    {
                        foreach (MeshWrapper3D<ITensionBarPartMesh> oldItem in e.OldItems)
                        {
                            this.Remove(oldItem);
                        }

                    }

                    break;
            }
        }

        /// <summary>
        /// Rebuilds from scratch: every wrapper is removed from Parts3D and new ones are made from
        /// Parts, so repeated calls never pile up meshes.
        /// </summary>
        public void Refresh()
        {
            this.Clear();

            this.AddParts(this.Parts);
        }

        #region Create

        private void Clear()
        {
          if (this.Parts3D != null)
          {
            // Removing index 0 once per original item empties the list. Each RemoveAt raises its
            // own Remove event with that wrapper in OldItems, whereas ObservableCollection.Clear
            // would raise Reset, which OnPartsCollectionChanged ignores.
            for (int i = this.Parts3D.Count; i > 0; i--)
            {
              this.Parts3D.RemoveAt(0);
            }
          }
        }

        protected virtual void AddParts(IList<ITensionBarPart> parts)
        {
            if (parts != null)
            {
                ObservableCollection<MeshWrapper3D<ITensionBarPartMesh>> partsMeshList = this.Parts3D;

                // Parts are laid out downward from the top at Length/2, and each step lowers yPos
                // by that part's length before it becomes the offset. Example: Length 1.0 with
                // parts of 0.3 and 0.7 gives OffsetY 0.2 for the first and -0.5 for the second.
                // The stack ends at -Length/2 when the part lengths add up to Length.
                double yPos = this.Length / 2;
               
                for (int i = 0; i < parts.Count; i++)
                {
                    ITensionBarPart part = parts[i];
                    TensionBarPartMesh partMesh = null;

                    partMesh = new TensionBarPartMesh(part);

                    MeshWrapper3D<ITensionBarPartMesh> partMesh3D = new MeshWrapper3D<ITensionBarPartMesh>(partMesh, this.getMaterial(part));
                    // Each mesh takes inner radii from its neighbours: InnerRadius2 from the part
                    // before and InnerRadius1 from the part after. The first part never sets
                    // InnerRadius2 and the last never sets InnerRadius1. A neighbour that is not
                    // an ITensionBarPartLength gives 0.
                    if (i > 0)
                    {
                        partMesh.InnerRadius2 = this.getRadius(parts[i - 1]);
                    }

                    if (i < parts.Count - 1)
                    {
                        partMesh.InnerRadius1 = this.getRadius(parts[i + 1]);
                    }

                    // Every part gets the same Z offset, minus half the bar diameter, on its own
                    // wrapper's Center.
                    partMesh3D.Center.OffsetZ = - this.Diameter/2;

                    if (part is ITensionBarPartList)
                    {
                        // List parts move down by their own length, like every other kind of
                        // part.
                        yPos = yPos - this.getLength(part);
                        partMesh3D.Center.OffsetY = yPos;
                    }
                    else
                    {
                        yPos = yPos - this.getLength(part);
                        partMesh3D.Center.OffsetY = yPos;
                    }

            
                  // AutoRefresh is switched on before the wrapper enters Parts3D, so the Add event
                  // hands this.Add a wrapper already in that state.
                  partMesh3D.AutoRefresh = true;
                  partsMeshList.Add(partMesh3D);
                }
            }
        }

        private Material getMaterial(ITensionBarPart part)
        {
            // Stainless parts are drawn DeepSkyBlue and all others LightGray, with a new material
            // made for each part.
            return new DiffuseMaterial (new SolidColorBrush(part.IsStainlessSteel ? Colors.DeepSkyBlue : Colors.LightGray));

        }


        /// <summary>
        /// Returns one part's length in LinearUnit, checking the three length-carrying types in
        /// this order so the first match wins. Any other part counts as 0 and so ends up with the
        /// same OffsetY as the part before it.
        /// </summary>
        protected virtual double getLength(ITensionBarPart part)
        {
            if (part is ITensionBarPartLength)
            {
                return MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(((ITensionBarPartLength)part).Length, Linear.mm, LinearUnit);
            }
            else if (part is ITensionBarPartConduit)
            {
                return MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(((ITensionBarPartConduit)part).Length, Linear.mm, LinearUnit);
            }
            else if (part is ITensionBarPartList)
            {
                return MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(((ITensionBarPartList)part).Length, Linear.mm, LinearUnit);
            }

            return 0;
        }

        /// <summary>
        /// The radius is half of ds, converted from millimetres; for example ds of 20 mm gives 10
        /// mm before conversion. Only ITensionBarPartLength parts have one, and all others return
        /// 0.
        /// </summary>
        private double getRadius(ITensionBarPart part)
        {
            if (part is ITensionBarPartLength)
            {
                return MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(((ITensionBarPartLength)part).ds / 2, Linear.mm, LinearUnit);
            }
           
            return 0;
        }

        #endregion


        #endregion
    }
}
