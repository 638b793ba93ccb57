/*
 * Builds one mesh from BoxTriangulator boxes and adds a thin edge slab on each side that a box
 * flags in EdgeSides. Triangulate clears the four shared vertex, normal, index and texture
 * collections and lets each box append its triangles. It then runs six side checks, each of which
 * yields a slab and a transform: rotate the slab onto the face, move it to the box centre, and
 * push it out by half the box plus half the slab. Assigning Triangulators or EdgeHeight, or
 * editing an observable Triangulators collection, all end in PropertyChanged.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Graphics3D.Factories;

namespace HIT.Graphics3D.Mesh
{
	internal class TriangulatorMesh : MeshGeneratorBase
	{
		/// <summary>
		/// The change callback keeps a CollectionChanged subscription on whichever collection is
		/// currently assigned.
		/// </summary>
		public static readonly DependencyProperty TriangulatorsProperty = 
			AHITObject.Register<IEnumerable<BoxTriangulator>, TriangulatorMesh>("Values", default(IEnumerable<BoxTriangulator>),
				OnTriangulatorsPropertyChanged);

		/// <summary>
		/// Thickness given to every edge slab; the default is 0.05.
		/// </summary>
		public static readonly DependencyProperty EdgeHeightProperty =
			AHITObject.Register<double, TriangulatorMesh>("EdgeHeight", 0.05, PropertyChanged);

		/// <summary>
		/// Shape shared by the six IsEdgeGeometry methods. They return true with geometry and
		/// transform set when the box flags that side; otherwise both outputs are null.
		/// </summary>
		private delegate bool EdgeValidatorDelegate(BoxTriangulator box, out MeshGeometry3D geometry, out Transform3D transform);

		public TriangulatorMesh()
		{

		}

		public IEnumerable<BoxTriangulator> Triangulators
		{
			get { return (IEnumerable<BoxTriangulator>) GetValue(TriangulatorsProperty); }
			set { SetValue(TriangulatorsProperty, value); }
		}

		public double EdgeHeight
		{
			get { return (double) GetValue(EdgeHeightProperty); }
			set { SetValue(EdgeHeightProperty, value); }
		}

		/// <summary>
		/// Unsubscribing from the old collection first means a replaced collection can no longer
		/// fire into this mesh. A plain enumerable is accepted, but only reassigning it updates the
		/// mesh.
		/// </summary>
		private static void OnTriangulatorsPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs args)
		{
			if (sender != null && typeof(TriangulatorMesh).IsAssignableFrom(sender.GetType()))
			{
				var mesh = (TriangulatorMesh) sender;
				if (args.Property == TriangulatorsProperty)
				{
					if (args.OldValue != null && typeof(INotifyCollectionChanged).IsAssignableFrom(args.OldValue.GetType()))
					{
						((INotifyCollectionChanged)args.OldValue).CollectionChanged -= mesh.OnTriangulatorsCollectionChanged;
					}
					if (args.NewValue != null && typeof(INotifyCollectionChanged).IsAssignableFrom(args.NewValue.GetType()))
					{
						((INotifyCollectionChanged)args.NewValue).CollectionChanged += mesh.OnTriangulatorsCollectionChanged;
					}

					mesh.PropertyChanged(args);
				}
			}
		}

		protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
		{
			vertices.Clear();
			normals.Clear();
			indices.Clear();
			textures.Clear();
			// Triangulators is null by default until a collection is assigned; the mesh then
			// stays empty.
			if (Triangulators == null)
			{
				return;
			}
			// Boxes are handled in enumeration order, and AddGeometry gets the same four
			// collections, so each box's slabs follow its own triangles. The checks run Top,
			// Bottom, Front, Rear, Left, Right.
			foreach (BoxTriangulator triangulator in Triangulators)
			{
				triangulator.Triangulate(vertices, normals, indices, textures);

				MeshGeometry3D geometry = null;
				Transform3D transform = null;

				List<EdgeValidatorDelegate> validators = new List<EdgeValidatorDelegate>();
				validators.Add(IsEdgeGeometryTop);
				validators.Add(IsEdgeGeometryBottom);
				validators.Add(IsEdgeGeometryFront);
				validators.Add(IsEdgeGeometryRear);
				validators.Add(IsEdgeGeometryLeft);
				validators.Add(IsEdgeGeometryRight);

				foreach (EdgeValidatorDelegate validator in validators)
				{
					if (validator(triangulator, out geometry, out transform))
					{
						AddGeometry(geometry, transform, vertices, normals, indices, textures);
					}
				}
			}
		}

		/// <summary>
		/// Freezable calls this factory when cloning. It returns a fresh mesh whose property values
		/// are then copied by the Freezable machinery.
		/// </summary>
		protected override Freezable CreateInstanceCore()
		{
			return new TriangulatorMesh();
		}

		private bool IsEdgeGeometryTop(BoxTriangulator box, out MeshGeometry3D geometry, out Transform3D transform)
		{
			geometry = null;
			transform = null;

			bool result = checkSite(box.EdgeSides, EBoxSide.Top);
			if (result)
			{
				// The slab is built at the origin, spanning the box's X and Z, with EdgeHeight as
				// its Y thickness.
				Vector3D tfSize = new Vector3D(box.Size.X, EdgeHeight, box.Size.Z);

				EdgeTriangulator tri = getEdgeTriangulator(new Point3D(), tfSize);

				geometry = tri.Triangulate();

				Transform3DGroup tfGroup = new Transform3DGroup();
				// Transform3DGroup applies its children in order: a 0 degree turn (Top already
				// faces +Y), a move to the box centre, then a lift of half the box height plus
				// half the slab. If tri.Size.Y is 0.05 and the box height is 2, the lift is 1.025.
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(1, 0, 0), 0)));
				tfGroup.Children.Add(new TranslateTransform3D(new Vector3D(box.Center.X, box.Center.Y, box.Center.Z)));
				Vector3D traVec = new Vector3D(0, box.Size.Y / 2 + tri.Size.Y / 2, 0);
				tfGroup.Children.Add(new TranslateTransform3D(traVec));

				transform = tfGroup;

				geometry = tri.Triangulate();
			}

			return result;
		}

		private bool IsEdgeGeometryBottom(BoxTriangulator box, out MeshGeometry3D geometry, out Transform3D transform)
		{
			geometry = null;
			transform = null;

			bool result = checkSite(box.EdgeSides, EBoxSide.Bottom);
			if (result)
			{
				var tfSize = new Vector3D(box.Size.X, EdgeHeight, box.Size.Z);

				EdgeTriangulator tri = getEdgeTriangulator(new Point3D(), tfSize);

				geometry = tri.Triangulate();

				Transform3DGroup tfGroup = new Transform3DGroup();
				// A 180 degree turn about X flips the slab to face -Y, and the negated offset then
				// puts it under the box.
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(1, 0, 0), 180)));
				tfGroup.Children.Add(new TranslateTransform3D(new Vector3D(box.Center.X, box.Center.Y, box.Center.Z)));
				Vector3D traVec = new Vector3D(0, box.Size.Y / 2 + tri.Size.Y / 2, 0);
				traVec.Negate();
				tfGroup.Children.Add(new TranslateTransform3D(traVec));

				transform = tfGroup;

				geometry = tri.Triangulate();
			}

			return result;
		}

		private bool IsEdgeGeometryFront(BoxTriangulator box, out MeshGeometry3D geometry, out Transform3D transform)
		{
			geometry = null;
			transform = null;

			bool result = checkSite(box.EdgeSides, EBoxSide.Front);
			if (result)
			{
				// For the Z-facing sides the slab spans X and the box height. A 90 degree turn
				// about +X swings its Y thickness onto +Z, and the offset uses half the box depth.
				var tfSize = new Vector3D(box.Size.X, EdgeHeight, box.Size.Y);

				EdgeTriangulator tri = getEdgeTriangulator(new Point3D(), tfSize);

				geometry = tri.Triangulate();

				Transform3DGroup tfGroup = new Transform3DGroup();
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(1, 0, 0), 90)));
				tfGroup.Children.Add(new TranslateTransform3D(new Vector3D(box.Center.X, box.Center.Y, box.Center.Z)));
				Vector3D traVec = new Vector3D(0, 0, box.Size.Z / 2 + tri.Size.Y / 2);
				tfGroup.Children.Add(new TranslateTransform3D(traVec));
				

				transform = tfGroup;

				geometry = tri.Triangulate();
			}

			return result;
		}

		private bool IsEdgeGeometryRear(BoxTriangulator box, out MeshGeometry3D geometry, out Transform3D transform)
		{
			geometry = null;
			transform = null;

			bool result = checkSite(box.EdgeSides, EBoxSide.Rear);
			if (result)
			{
				var tfSize = new Vector3D(box.Size.X, EdgeHeight, box.Size.Y);

				EdgeTriangulator tri = getEdgeTriangulator(new Point3D(), tfSize);

				geometry = tri.Triangulate();

				Transform3DGroup tfGroup = new Transform3DGroup();
				// Turning about -X sends the thickness to -Z, which matches the negated offset.
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(-1, 0, 0), 90)));
				tfGroup.Children.Add(new TranslateTransform3D(new Vector3D(box.Center.X, box.Center.Y, box.Center.Z)));
				Vector3D traVec = new Vector3D(0, 0, box.Size.Z / 2 + tri.Size.Y / 2);
				traVec.Negate();
				tfGroup.Children.Add(new TranslateTransform3D(traVec));

				transform = tfGroup;

				geometry = tri.Triangulate();
			}

			return result;
		}

		private bool IsEdgeGeometryLeft(BoxTriangulator box, out MeshGeometry3D geometry, out Transform3D transform)
		{
			geometry = null;
			transform = null;

			bool result = checkSite(box.EdgeSides, EBoxSide.Left);
			if (result)
			{
				// The slab spans the box depth and height. The turn about Y and then the turn
				// about Z move its thickness onto -X, which matches the negated offset of half the
				// box width.
				var tfSize = new Vector3D(box.Size.Z, EdgeHeight, box.Size.Y);
				EdgeTriangulator tri = getEdgeTriangulator(new Point3D(), tfSize);

				geometry = tri.Triangulate();

				Transform3DGroup tfGroup = new Transform3DGroup();
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(0, 1, 0), 90)));
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(0, 0, 1), 90)));
				tfGroup.Children.Add(new TranslateTransform3D(new Vector3D(box.Center.X, box.Center.Y, box.Center.Z)));
				Vector3D traVec = new Vector3D(box.Size.X / 2 + tri.Size.Y / 2, 0, 0);
				traVec.Negate();
				tfGroup.Children.Add(new TranslateTransform3D(traVec));

				transform = tfGroup;

				geometry = tri.Triangulate();
			}

			return result;
		}

		private bool IsEdgeGeometryRight(BoxTriangulator box, out MeshGeometry3D geometry, out Transform3D transform)
		{
			geometry = null;
			transform = null;

			bool result = checkSite(box.EdgeSides, EBoxSide.Right);
			if (result)
			{
				var tfSize = new Vector3D(box.Size.Z, EdgeHeight, box.Size.Y);
				EdgeTriangulator tri = getEdgeTriangulator(new Point3D(), tfSize);

				geometry = tri.Triangulate();

				Transform3DGroup tfGroup = new Transform3DGroup();
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(0, 1, 0), 90)));
				// Turning about -Z instead of +Z puts the thickness on +X, which matches the
				// positive offset.
				tfGroup.Children.Add(new RotateTransform3D(new AxisAngleRotation3D(new Vector3D(0, 0, -1), 90)));
				tfGroup.Children.Add(new TranslateTransform3D(new Vector3D(box.Center.X, box.Center.Y, box.Center.Z)));
				Vector3D traVec = new Vector3D(box.Size.X / 2 + tri.Size.Y / 2, 0, 0);
				tfGroup.Children.Add(new TranslateTransform3D(traVec));

				transform = tfGroup;

				geometry = tri.Triangulate();
			}

			return result;
		}

		private EdgeTriangulator getEdgeTriangulator(Point3D center, Vector3D size)
		{
			// One segment per 10 units of each extent, truncated, with floors of 5 on X and 1 on Y
			// and Z. For example, 120 gives 12, 30 gives 5, and a 0.05 thickness gives 1.
			// ClosedSides lists every side except Top.
			return new EdgeTriangulator(center, size, Math.Max((int) (size.X/10), 5), Math.Max((int) (size.Y/10), 1), Math.Max((int) (size.Z/10), 1))
			{
				ClosedSides = EBoxSide.Right | EBoxSide.Rear | EBoxSide.Left | EBoxSide.Front | EBoxSide.Bottom
			};
		}

		/// <summary>
		/// This is true when any bit of side is set in sides, so a combined side value matches if
		/// any one of its sides is flagged.
		/// </summary>
		private bool checkSite(EBoxSide sides, EBoxSide side)
		{
			return (sides & side) != 0;
		}

		#region Events
		/// <summary>
		/// The collection reference is unchanged, so it is passed as both the old and the new
		/// value. The edit then takes the same PropertyChanged path as an assignment.
		/// </summary>
		private void OnTriangulatorsCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
		{
			PropertyChanged(new DependencyPropertyChangedEventArgs(TriangulatorsProperty, Triangulators, Triangulators));
		}
		#endregion

	}
}
