/*
 * Builds the WPF mesh of an L-shaped corner piece: a plate Size.Y thick whose footprint is a
 * Size.X square with its inner corner removed, leaving two legs each Size.Z wide. Triangulate lays
 * out six footprint corners in the XZ plane and emits every face as a quadrilateral through
 * createRectangle into the collections it is given. Those faces are the upper and lower plate
 * faces, an outward ledge and upright wing along four of the six side edges on both faces, and the
 * side walls. The wings on the lower face mirror those on the upper face in Y.
 */
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract;
using System;

namespace HIT.Graphics3D
{
	/// <summary>
	/// Reads the inherited Size, Wing and ExtendingWingHeight values and supplies only its own
	/// triangulation and clone instance.
	/// </summary>
	internal class PolystyreneShapeHit2CornerMesh : PolystyreneShapeHIT2Mesh
	{
		#region Constructor

		public PolystyreneShapeHit2CornerMesh()
		{
		}

		#endregion //Constructor

		#region Properties
		// Using a DependencyProperty as the backing store for CornerLength.  This enables animation, styling, binding, etc...
		const string CornerLengthPropertyName = "CornerLength";
		/// <summary>
		/// Default 0.05; changes go to the same PropertyChanged callback used by the other
		/// registered properties.
		/// </summary>
		public static readonly DependencyProperty CornerLengthProperty =
			AHITObject.Register<double, PolystyreneShapeHit2CornerMesh>(CornerLengthPropertyName, 0.05, PropertyChanged);

		/// <summary>
		/// The obsolete message says the corner length follows from the size: the part of the long
		/// leg reaching past the other leg is Size.X − Size.Z (170 − 75 = 95 in the default
		/// proportions), and Triangulate builds that length from Size and never reads this
		/// property.
		/// </summary>
		[Obsolete("Size.X entspricht Size.Z + CornerLength")]
		public double CornerLength
		{
			get { return (double)GetValue(CornerLengthProperty); }
			set { SetValue(CornerLengthProperty, value); }
		}
		#endregion //Properties

		#region Methods

		/// <summary>
		/// Freezable cloning creates copies through this method, so returning this exact type keeps
		/// clones using this class's Triangulate rather than the base one.
		/// </summary>
		protected override Freezable CreateInstanceCore()
		{
			return new PolystyreneShapeHit2CornerMesh();
		}

		protected override void Triangulate(
			DependencyPropertyChangedEventArgs args,
			Point3DCollection vertices,
			Vector3DCollection normals,
			Int32Collection indices,
			PointCollection textures)
		{
			// Clearing first makes each call rebuild the geometry from scratch instead of
			// appending to the previous mesh.
			vertices.Clear();
			normals.Clear();
			indices.Clear();
			textures.Clear();

			// Values are copied into locals, so the scaling below changes only these locals and
			// never writes back to the properties.
			Size3D size = Size;
			var wing = Wing;
			var extendingWingHeight = ExtendingWingHeight;
			// An empty Size3D leaves all four collections empty.
			if (!size.IsEmpty)
			{
				// Each component of the normalized (1,1,1) vector is 1/√3 ≈ 0.577; it is used
				// below only as that scale factor for the wing values.
				Vector3D unitDiagonal = new Vector3D(1.0, 1.0, 1.0);
				unitDiagonal.Normalize();

				// original size 170x75x170

				// Geometry on the basis of Size.Z and the height of the bottom plate
				Point3D P1_Bottom = new Point3D(0, 0, 0);
				// Tracing 170×75×170 gives P1 (0,0,0), P2 (170,0,0), P3 (170,0,−170), P4
				// (95,0,−170), P5 (95,0,−75), P6 (0,0,−75), so one leg runs along +X and the other
				// along −Z, each Size.Z wide, with P5 at the inner corner.
				Point3D P2_Bottom = P1_Bottom + new Vector3D(size.X, 0, 0);
				Point3D P3_Bottom = P2_Bottom - new Vector3D(0, 0, size.X);
				Point3D P4_Bottom = P3_Bottom - new Vector3D(size.Z, 0, 0);
				Point3D P5_Bottom = P4_Bottom + new Vector3D(0, 0, size.X - Size.Z);
				Point3D P6_Bottom = P5_Bottom - new Vector3D(size.X - Size.Z, 0, 0);

				// ((((((((( bottom plate ))))))))))

				// bottom part
				Vector3D yBottom = new Vector3D(0, size.Y / 2, 0);
				// Each plate face is split along the diagonal P2–P5 into two four-sided pieces,
				// one per leg; the lower face sits at −Size.Y/2 and the upper at +Size.Y/2.
				createRectangle(P1_Bottom - yBottom, P2_Bottom - yBottom, P5_Bottom - yBottom, P6_Bottom - yBottom, true, vertices, normals, indices, textures);
				createRectangle(P2_Bottom - yBottom, P3_Bottom - yBottom, P4_Bottom - yBottom, P5_Bottom - yBottom, true, vertices, normals, indices, textures);

				// top part
				createRectangle(P1_Bottom + yBottom, P2_Bottom + yBottom, P5_Bottom + yBottom, P6_Bottom + yBottom, true, vertices, normals, indices, textures);
				createRectangle(P2_Bottom + yBottom, P3_Bottom + yBottom, P4_Bottom + yBottom, P5_Bottom + yBottom, true, vertices, normals, indices, textures);

				#region ((((((((( left and right walls of bottom plate ))))))))))

				// left wing
				wing *= unitDiagonal.Z;

				// lower extending wing height
				extendingWingHeight *= unitDiagonal.Y;

				// Each corner is pushed outward by wing.Z, perpendicular to the edges it joins (P2
				// and P5 along both axes), and raised extendingWingHeight − wing.Y above the upper
				// face, giving the top rim of the wing.
				var P1_Left_Top = P1_Bottom + yBottom + new Vector3D(0, extendingWingHeight - wing.Y, wing.Z);
				var P2_Left_Top = P2_Bottom + yBottom + new Vector3D(wing.Z, extendingWingHeight - wing.Y, wing.Z);
				var P3_Left_Top = P3_Bottom + yBottom + new Vector3D(wing.Z, extendingWingHeight - wing.Y, 0);
				var P4_Left_Top = P4_Bottom + yBottom + new Vector3D(-wing.Z, extendingWingHeight - wing.Y, 0);
				var P5_Left_Top = P5_Bottom + yBottom + new Vector3D(-wing.Z, extendingWingHeight - wing.Y, -wing.Z);
				var P6_Left_Top = P6_Bottom + yBottom + new Vector3D(0, extendingWingHeight - wing.Y, -wing.Z);

				// these are the invisible surfaces below the wings
				createRectangle(P1_Left_Top, P2_Left_Top, P2_Bottom + yBottom, P1_Bottom + yBottom, true, vertices, normals, indices, textures);
				createRectangle(P2_Left_Top, P3_Left_Top, P3_Bottom + yBottom, P2_Bottom + yBottom, true, vertices, normals, indices, textures);

				createRectangle(P4_Left_Top, P5_Left_Top, P5_Bottom + yBottom, P4_Bottom + yBottom, true, vertices, normals, indices, textures);
				createRectangle(P5_Left_Top, P6_Left_Top, P6_Bottom + yBottom, P5_Bottom + yBottom, true, vertices, normals, indices, textures);


				// Dropping a top rim point by extendingWingHeight puts it at the wing's lower rim,
				// wing.Y below the upper face; the rectangles labelled 1 - 2 and so on then join
				// that rim horizontally back to the plate edge as a ledge.
				var PointSkewOffset = new Vector3D(0, extendingWingHeight, 0);

				// these are the wings
				createRectangle(P1_Left_Top - PointSkewOffset, P2_Left_Top - PointSkewOffset, P2_Left_Top, P1_Left_Top, true, vertices, normals, indices, textures);
				createRectangle(P2_Left_Top - PointSkewOffset, P3_Left_Top - PointSkewOffset, P3_Left_Top, P2_Left_Top, true, vertices, normals, indices, textures);

				createRectangle(P4_Left_Top - PointSkewOffset, P5_Left_Top - PointSkewOffset, P5_Left_Top, P4_Left_Top, true, vertices, normals, indices, textures);
				createRectangle(P5_Left_Top - PointSkewOffset, P6_Left_Top - PointSkewOffset, P6_Left_Top, P5_Left_Top, true, vertices, normals, indices, textures);


				// 1 - 2
				createRectangle(P1_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P2_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P2_Left_Top - PointSkewOffset, P1_Left_Top - PointSkewOffset, true, vertices, normals, indices, textures);

				// 2 - 3
				createRectangle(P2_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P3_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P3_Left_Top - PointSkewOffset, P2_Left_Top - PointSkewOffset, true, vertices, normals, indices, textures);

				// 4 - 5
				createRectangle(P4_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P5_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P5_Left_Top - PointSkewOffset, P4_Left_Top - PointSkewOffset, true, vertices, normals, indices, textures);

				// 5 - 6
				createRectangle(P5_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P6_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P6_Left_Top - PointSkewOffset, P5_Left_Top - PointSkewOffset, true, vertices, normals, indices, textures);


				// mirroring points
				var P1_Right_Top = P1_Bottom - yBottom + new Vector3D(0, -extendingWingHeight + wing.Y, wing.Z);
				// The lower face repeats the construction mirrored in Y: yBottom and the height
				// offsets change sign while the outward XZ offsets stay the same, so these wings
				// hang downward.
				var P2_Right_Top = P2_Bottom - yBottom + new Vector3D(wing.Z, -extendingWingHeight + wing.Y, wing.Z);
				var P3_Right_Top = P3_Bottom - yBottom + new Vector3D(wing.Z, -extendingWingHeight + wing.Y, 0);
				var P4_Right_Top = P4_Bottom - yBottom + new Vector3D(-wing.Z, -extendingWingHeight + wing.Y, 0);
				var P5_Right_Top = P5_Bottom - yBottom + new Vector3D(-wing.Z, -extendingWingHeight + wing.Y, -wing.Z);
				var P6_Right_Top = P6_Bottom - yBottom + new Vector3D(0, -extendingWingHeight + wing.Y, -wing.Z);

				// these are the invisible surfaces below the wings
				createRectangle(P1_Right_Top, P2_Right_Top, P2_Bottom - yBottom, P1_Bottom - yBottom, true, vertices, normals, indices, textures);
				createRectangle(P2_Right_Top, P3_Right_Top, P3_Bottom - yBottom, P2_Bottom - yBottom, true, vertices, normals, indices, textures);

				createRectangle(P4_Right_Top, P5_Right_Top, P5_Bottom - yBottom, P4_Bottom - yBottom, true, vertices, normals, indices, textures);
				createRectangle(P5_Right_Top, P6_Right_Top, P6_Bottom - yBottom, P5_Bottom - yBottom, true, vertices, normals, indices, textures);

				// With the offset negated, subtracting it raises the point, so the upper rim of
				// each downward wing lies wing.Y above the lower face, level with the lower ledge.
				PointSkewOffset = new Vector3D(0, -extendingWingHeight, 0);

				// these are the wings
				createRectangle(P1_Right_Top - PointSkewOffset, P2_Right_Top - PointSkewOffset, P2_Right_Top, P1_Right_Top, true, vertices, normals, indices, textures);
				createRectangle(P2_Right_Top - PointSkewOffset, P3_Right_Top - PointSkewOffset, P3_Right_Top, P2_Right_Top, true, vertices, normals, indices, textures);

				createRectangle(P4_Right_Top - PointSkewOffset, P5_Right_Top - PointSkewOffset, P5_Right_Top, P4_Right_Top, true, vertices, normals, indices, textures);
				createRectangle(P5_Right_Top - PointSkewOffset, P6_Right_Top - PointSkewOffset, P6_Right_Top, P5_Right_Top, true, vertices, normals, indices, textures);


				// 1 - 2
				createRectangle(
					P1_Bottom - yBottom + new Vector3D(0, wing.Y, 0), // 1
					P2_Bottom - yBottom + new Vector3D(0, wing.Y, 0), // 2
					P2_Right_Top - PointSkewOffset,                     // 3
					P1_Right_Top - PointSkewOffset,                     // 4
					true, vertices, normals, indices, textures);

				// 2 - 3
				createRectangle(
					P2_Bottom - yBottom + new Vector3D(0, wing.Y, 0), // 1
					P3_Bottom - yBottom + new Vector3D(0, wing.Y, 0), // 2
					P3_Right_Top - PointSkewOffset,                 // 3
					P2_Right_Top - PointSkewOffset,                 // 4
					true, vertices, normals, indices, textures);

				// 4 - 5
				createRectangle(P4_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P5_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P5_Right_Top - PointSkewOffset, P4_Right_Top - PointSkewOffset, true, vertices, normals, indices, textures);

				// 5 - 6
				createRectangle(P5_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P6_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P6_Right_Top - PointSkewOffset, P5_Right_Top - PointSkewOffset, true, vertices, normals, indices, textures);

				#endregion

				#region ((((((((( forming wall ))))))))))

				// The leg ends P6–P1 and P3–P4 carry no ledges or wings, so their walls span the
				// full thickness from −Size.Y/2 to +Size.Y/2.
				createRectangle(P6_Bottom - yBottom, P1_Bottom - yBottom, P1_Bottom + yBottom, P6_Bottom + yBottom, true, vertices, normals, indices, textures);
				createRectangle(P3_Bottom - yBottom, P4_Bottom - yBottom, P4_Bottom + yBottom, P3_Bottom + yBottom, true, vertices, normals, indices, textures);

				// Along the four edges with wings, the wall runs only between the two ledges, from
				// wing.Y above the lower face to wing.Y below the upper face, closing the gap that
				// the ledges leave.
				createRectangle(P1_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P2_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P2_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P1_Bottom + yBottom - new Vector3D(0, wing.Y, 0), true, vertices, normals, indices, textures);
				createRectangle(P2_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P3_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P3_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P2_Bottom + yBottom - new Vector3D(0, wing.Y, 0), true, vertices, normals, indices, textures);

				createRectangle(P4_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P5_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P5_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P4_Bottom + yBottom - new Vector3D(0, wing.Y, 0), true, vertices, normals, indices, textures);
				createRectangle(P5_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P6_Bottom - yBottom + new Vector3D(0, wing.Y, 0), P6_Bottom + yBottom - new Vector3D(0, wing.Y, 0), P5_Bottom + yBottom - new Vector3D(0, wing.Y, 0), true, vertices, normals, indices, textures);

				#endregion

			} // if size not empty

		}

		#endregion //Methods
	}
}
