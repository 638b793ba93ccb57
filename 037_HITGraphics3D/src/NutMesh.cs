using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using SellaVia.Math;
using HIT.Data.Graphic.Sc;
using HIT.Contract;
using HIT.Contract.Sc;

namespace HIT.Graphics3D
{
	/// <summary>
	/// Builds a hex nut as a flat ring between an inner and an outer circle, then adds six rotated
	/// bevel faces cut from the template in contourTopArea.
	/// </summary>
	internal class NutMesh : MeshBase
	{
		#region Constructor

		public NutMesh()
		{
		}

		#endregion //Constructor

		private List<SellaVia.Math.PointD> contourOut = new List<PointD>();
		private List<SellaVia.Math.PointD> contourIn = new List<PointD>();

		private List<SellaVia.Math.PointD> contourTopArea = new List<PointD>();
		private List<SellaVia.Math.PointD> contourOutSegment = new List<PointD>();

		protected const double SCALE = 1000;
		/// <summary>
		/// Number of points on each circle; SetContour's 3.75° step assumes this value, because 96
		/// * 3.75 = 360.
		/// </summary>
		protected const int nRad = 96;

		#region Properties
		public IScNut Values
		{
			[DebuggerStepThrough]
			get { return (IScNut)GetValue(ValuesProperty); }
			[DebuggerStepThrough]
			set { SetValue(ValuesProperty, value); }
		}

		// Using a DependencyProperty as the backing store for Contour.  This enables animation, styling, binding, etc...
		public static readonly DependencyProperty ValuesProperty =
			AHITObject.Register<IScNut, NutMesh>("Values", null, PropertyChanged);

		#endregion //Properties

		/// <summary>
		/// When implemented in a derived class, creates a new instance of the
		/// <see cref="T:System.Windows.Freezable" /> derived class when
		/// <see cref="M:System.Windows.Freezable.Clone" /> is called.
		/// </summary>
		/// <returns>
		/// The new instance.
		/// </returns>
		protected override Freezable CreateInstanceCore()
		{
			return new NutMesh();
		}

		#region Methods

		/// <summary>
		/// Rebuilds every contour from Values. Triangulate indexes contourIn and contourOut up to
		/// nRad and contourTopArea up to index 7, so it must run on these results.
		/// </summary>
		protected override void SetContour(DependencyPropertyChangedEventArgs e)
		{
			/* Zu Beginn der Methode wurde ein values.Clear() eingefügt.
			   Grund dafür ist, dass sich bei einer Werteänderung
               die Länge der Kontur bzw. des Wertearrays änderte. (but quick and dirty)
               Sollen die Mesches zudem noch an der Endfestigkeitsmethode
               teilnehmen, dann kann dies zu Problemen führen.
               Besser wäre dann vom contour.Count auszugehen --
               oder besser noch, die Anzahl der Segmente anzugeben. 
			*/
			contourIn.Clear();
			// Both lists are cleared first so a new value never appends to the old points.
			// Otherwise the lists would grow past nRad and Triangulate would read stale points.
			contourOut.Clear();

			// The inner radius is one unit smaller than half of Size, e.g. Size 20 gives radius 9.
			double radius = Values.Size / 2d - 1;
			double r = Values.WrenchSize / 2d;
			// Must stay equal to 360 / nRad, or the ring will not close between the last point and
			// the first.
			double phi = 3.75; //360°/96=3.75

			PointD midPoint = new PointD(0, 0);
			for (int i = 0; i < nRad; i++)
			{
				PointD point = new PointD(radius, 0);
				Geo.DrivePoint_DEG(point, midPoint, phi * i);
				contourIn.Add(point);

				point = new PointD(r, 0);
				Geo.DrivePoint_DEG(point, midPoint, phi * i);
				contourOut.Add(point);
			}

			//wir wollen auch die Endfestigkeit bestimmen
			_netGen.Contour = contourOut;

			//zudem müssen die Flächen des Sechskantes bestimmt werden:
			// er wird in 6 Flächen, die jeweils auf einem gleichseitigem Dreieck befinden zerlegt
			double s_out = Values.WrenchSize;
			//die größere Diagonale, wird als e (außer Kreis) bezeichnet
			//wenn Eckenweite noch nicht vorhanden -> fehlerhaft
			double e_out = Math.Max(Values.CornerWidth, 2 * Values.WrenchSize / Math.Sqrt(3));

			// Half the length of a hexagon side. For s_out = 17, a = tan 30° * 8.5 ≈ 4.91.
			double a = Math.Tan(30 * Math.PI / 180) * s_out / 2;
			//1/4 teile regulären Kreis in 6 Kreissegmente
			//Konstruktion eines Segmentes: 2 paralle Linien getrennt von a/2=p und l von außen+p; das Dreieck wird so in
			//2 rechtwinkelige Dreiecke zerlegt
			double p = 0.75 * e_out;
			// b is the full side length of the hexagon.
			double b = 2 * a;
			// Angle in degrees that a chord of length b cuts from a circle of radius p. If b > 2p,
			// Asin gets a value above 1 and returns NaN.
			double gamma = 2 * Math.Asin(b / (2 * p)) * 180 / Math.PI;
			// Height of the circular segment over that chord. It sets how far the bevel reaches in
			// from the top and bottom faces.
			double q = 0.75 * e_out * (1 - Math.Cos(gamma / 2 * Math.PI / 180));
			// The bevel is a polyline: the corner vertices sit at depth q, and the two middle
			// vertices sit at q/3.
			double q_seg = q / 3;

			// The four template points across the face are spaced e_out / 6 apart, so the whole
			// template is e_out / 2 wide.
			double r_seg = e_out / 6;

			// The template runs around the outline in order: bottom edge 0..3, then top edge 4..7
			// in reverse. Triangulate pairs index l with Count-1-l, so both edges must keep the
			// same number of points.
			contourTopArea.Clear();
			contourTopArea.Add(new PointD(0, q));
			contourTopArea.Add(new PointD(r_seg, q_seg));
			contourTopArea.Add(new PointD(2 * r_seg, q_seg));
			contourTopArea.Add(new PointD(3 * r_seg, q));
			contourTopArea.Add(new PointD(3 * r_seg, Values.Height - q));
			contourTopArea.Add(new PointD(2 * r_seg, Values.Height - q_seg));
			contourTopArea.Add(new PointD(r_seg, Values.Height - q_seg));
			contourTopArea.Add(new PointD(0, Values.Height - q));

			// Geo.Move gets a copy of each element through ref n, so whether the list changes
			// depends on whether PointD is a class or a struct.
			contourTopArea.ForEach(n => Geo.Move(ref n, -e_out / 4, 0));

			//6 Teilflächen
			//auch hier gibt es mehrere Ansätze, um das Problem zu lösen.
			//für die gleichmäßige Darstellung müssen die äußeren Kanten auf den Kreis gespiegelt werden:
			phi = 360 / 24;
			//wir drehen den Ursprung auf die äußere Eckkante
			//Anfangsfläche
			contourOutSegment.Clear();
			// Five points at 15° steps starting from 240°. Triangulate uses them as the rim
			// targets 0..4 for the bevel fans.
			for (int i = 0; i < 5; i++)
			{
				// Drawn slightly inside the wrench-size circle.
				PointD point = new PointD(r - 0.01, 0);
				Geo.DrivePoint_DEG(point, midPoint, 240 + phi * i);
				contourOutSegment.Add(point);
			}
		}

		/// <summary>
		/// The triangulate.
		/// </summary>
		/// <param name="args">
		/// The args.
		/// </param>
		/// <param name="vertices">
		/// The vertices.
		/// </param>
		/// <param name="normals">
		/// The normals.
		/// </param>
		/// <param name="indices">
		/// The indices.
		/// </param>
		/// <param name="textures">
		/// The textures.
		/// </param>
		protected override void Triangulate(
			DependencyPropertyChangedEventArgs args,
			Point3DCollection vertices,
			Vector3DCollection normals,
			Int32Collection indices,
			PointCollection textures)
		{
			// The collections are reused between rebuilds, so they are emptied before any triangle
			// is added.
			vertices.Clear();
			normals.Clear();
			indices.Clear();
			textures.Clear();

			//skalieren

			//die Wand
			double top = Values.Height / SCALE;

			// z level of the bottom face. It is also reused below as the bottom height h for the
			// bevels.
			int y = 0;
			// Each step draws one quad between the two circles, top and bottom. The modulo joins
			// the last segment back to index 0.
			for (int k = 0; k < nRad; k++)
			{
				int i = k;
				// The modulo closes the ring from index 95 back to index 0.
				int l = (k + 1) % nRad;
				Point3D topPoint = new Point3D(contourIn[i].X / SCALE, contourIn[i].Y / SCALE, top);
				Point3D topPoint2 = new Point3D(contourIn[l].X / SCALE, contourIn[l].Y / SCALE, top);
				Point3D topPoint3 = new Point3D(contourOut[l].X / SCALE, contourOut[l].Y / SCALE, top);

				Point3D topPoint4 = new Point3D(contourIn[i].X / SCALE, contourIn[i].Y / SCALE, top);
				Point3D topPoint5 = new Point3D(contourOut[l].X / SCALE, contourOut[l].Y / SCALE, top);
				Point3D topPoint6 = new Point3D(contourOut[i].X / SCALE, contourOut[i].Y / SCALE, top);

				// Top faces use false and bottom faces use true, so the two caps get opposite
				// winding and face away from each other.
				CreateTriangle(topPoint, topPoint2, topPoint3, false, vertices, normals, indices, textures);
				CreateTriangle(topPoint4, topPoint5, topPoint6, false, vertices, normals, indices, textures);

				topPoint = new Point3D(contourIn[i].X / SCALE, contourIn[i].Y / SCALE, y);
				topPoint2 = new Point3D(contourIn[l].X / SCALE, contourIn[l].Y / SCALE, y);
				topPoint3 = new Point3D(contourOut[l].X / SCALE, contourOut[l].Y / SCALE, y);

				topPoint4 = new Point3D(contourIn[i].X / SCALE, contourIn[i].Y / SCALE, y);
				topPoint5 = new Point3D(contourOut[l].X / SCALE, contourOut[l].Y / SCALE, y);
				topPoint6 = new Point3D(contourOut[i].X / SCALE, contourOut[i].Y / SCALE, y);

				CreateTriangle(topPoint, topPoint2, topPoint3, true, vertices, normals, indices, textures);
				CreateTriangle(topPoint4, topPoint5, topPoint6, true, vertices, normals, indices, textures);
			}

			//wand wurde gezeichnet

			//jetzt erfolgt die Deckfläche
			//Start linker unterer Eckpunkt
			double z = -Values.WrenchSize / 2 / SCALE;

			//und zwar immer im Uhrzeigersinn
			//immer sechs Dreiecke
			Vector3D v = new Vector3D(0, 0, 1);
			// Rotation of 60° about the z axis. It is applied once per hexagon side.
			Quaternion quaternion = new Quaternion(v, 60);
			Matrix3D transform = new Matrix3D();
			transform.Rotate(quaternion);

			// The rotation is applied before it is used, so side j gets (j+1)*60°. The first side
			// is therefore already rotated by 60°, and after six steps it returns to 360°.
			Matrix3D isum = new Matrix3D();
			for (int j = 0; j < 6; j++)
			{
				// The rotation accumulates, so isum for side j is the 60° rotation applied j+1
				// times.
				isum = Matrix3D.Multiply(isum, transform);

				for (int l = 0; l < 3; l++)
				{
					//der Index pro Punkt   
					int idx0 = l;
					// idx0/idx1 walk along the bottom edge of the template. idx2/idx3 walk the
					// matching top-edge points backwards, which gives three quads for l = 0..2.
					int idx1 = l + 1;
					int idx2 = contourTopArea.Count - 1 - l;
					int idx3 = contourTopArea.Count - 2 - l;
					//es müssen immer 3 Punkte übergeben werden
					//da bei der Erstellung bereits die Rotation wirksam werden soll,
					//erfolgen die Berechnungen hier bereits vorher:
					Point3D point = new Point3D(contourTopArea[idx0].X / SCALE, z, contourTopArea[idx0].Y / SCALE);
					// The template is laid out in the x/z plane at y = z, meaning one hexagon side
					// standing at distance WrenchSize/2 from the centre, before the rotation.
					Point3D point1 = new Point3D(contourTopArea[idx1].X / SCALE, z, contourTopArea[idx1].Y / SCALE);
					Point3D point2 = new Point3D(contourTopArea[idx3].X / SCALE, z, contourTopArea[idx3].Y / SCALE);

					Point3D point3 = new Point3D(contourTopArea[idx0].X / SCALE, z, contourTopArea[idx0].Y / SCALE);
					Point3D point4 = new Point3D(contourTopArea[idx3].X / SCALE, z, contourTopArea[idx3].Y / SCALE);
					Point3D point5 = new Point3D(contourTopArea[idx2].X / SCALE, z, contourTopArea[idx2].Y / SCALE);

					point = Point3D.Multiply(point, isum);
					point1 = Point3D.Multiply(point1, isum);
					point2 = Point3D.Multiply(point2, isum);
					point5 = Point3D.Multiply(point5, isum);
					point4 = Point3D.Multiply(point4, isum);
					// point3 and point are the same template point; point6 carries its rotated
					// copy for the second triangle.
					Point3D point6 = Point3D.Multiply(point3, isum);
					//unten (er muss zu beginn halt selbstständig transformiert werden)
					CreateTriangle(point, point1, point2, false, vertices, normals, indices, textures);
					CreateTriangle(point6, point4, point5, false, vertices, normals, indices, textures);
				}

				//jetzt die äußeren Flächen mit je 4 Dreiecken
				for (int l = 0; l < 2; l++)
				{
					// l = 0 builds the bottom bevel and l = 1 the top bevel. For the top bevel the
					// starting template index and the walking direction are mirrored.
					double h = l == 0 ? y : top;
					//Buchstabendrehereien
					bool revert = (l == 0 ? (1 == 1) : (0 == 1));
					// 0 and 7 are the outer ends of the template, at the bottom and top edges. dir
					// walks inward from there along three segments, so seg + 3*dir stays in the
					// range 0..7.
					int seg = l == 0 ? 0 : 7;
					int dir = l == 0 ? 1 : -1;
					// Each bevel is a fan that joins the four template points to the five rim
					// points at height h. It alternates triangles against the template and against
					// the rim.
					Point3D point = new Point3D(contourTopArea[seg].X / SCALE, z, contourTopArea[seg].Y / SCALE);
					Point3D point1 = new Point3D(contourTopArea[seg + dir].X / SCALE, z, contourTopArea[seg + dir].Y / SCALE);
					// The rim points are rotated by isum together with the face points, so each of
					// the six sides gets its own bevel.
					Point3D point2 = new Point3D(contourOutSegment[1].X / SCALE, contourOutSegment[1].Y / SCALE, h);

					Point3D point3 = new Point3D(contourTopArea[seg].X / SCALE, z, contourTopArea[seg].Y / SCALE);
					Point3D point4 = new Point3D(contourOutSegment[1].X / SCALE, contourOutSegment[1].Y / SCALE, h);
					Point3D point5 = new Point3D(contourOutSegment[0].X / SCALE, contourOutSegment[0].Y / SCALE, h);
					point = Point3D.Multiply(point, isum);
					point1 = Point3D.Multiply(point1, isum);
					point2 = Point3D.Multiply(point2, isum);
					point5 = Point3D.Multiply(point5, isum);
					point4 = Point3D.Multiply(point4, isum);
					Point3D point6 = Point3D.Multiply(point3, isum);
					CreateTriangle(point, point1, point2, revert, vertices, normals, indices, textures);
					CreateTriangle(point6, point4, point5, revert, vertices, normals, indices, textures);

					Point3D point7 = new Point3D(contourTopArea[seg + dir].X / SCALE, z, contourTopArea[seg + dir].Y / SCALE);
					point4 = new Point3D(contourOutSegment[2].X / SCALE, contourOutSegment[2].Y / SCALE, h);
					point5 = new Point3D(contourOutSegment[1].X / SCALE, contourOutSegment[1].Y / SCALE, h);
					point5 = Point3D.Multiply(point5, isum);
					point4 = Point3D.Multiply(point4, isum);
					CreateTriangle(Point3D.Multiply(point7, isum), point4, point5, revert, vertices, normals, indices, textures);

					point = new Point3D(contourTopArea[seg + dir].X / SCALE, z, contourTopArea[seg + dir].Y / SCALE);
					point1 = new Point3D(contourTopArea[seg + 2 * dir].X / SCALE, z, contourTopArea[seg + 2 * dir].Y / SCALE);
					point2 = new Point3D(contourOutSegment[2].X / SCALE, contourOutSegment[2].Y / SCALE, h);
					point = Point3D.Multiply(point, isum);
					point1 = Point3D.Multiply(point1, isum);
					point2 = Point3D.Multiply(point2, isum);
					CreateTriangle(point, point1, point2, revert, vertices, normals, indices, textures);

					Point3D point8 = new Point3D(contourTopArea[seg + 2 * dir].X / SCALE, z, contourTopArea[seg + 2 * dir].Y / SCALE);
					point4 = new Point3D(contourOutSegment[3].X / SCALE, contourOutSegment[3].Y / SCALE, h);
					point5 = new Point3D(contourOutSegment[2].X / SCALE, contourOutSegment[2].Y / SCALE, h);
					point5 = Point3D.Multiply(point5, isum);
					point4 = Point3D.Multiply(point4, isum);
					CreateTriangle(Point3D.Multiply(point8, isum), point4, point5, revert, vertices, normals, indices, textures);

					point = new Point3D(contourTopArea[seg + 2 * dir].X / SCALE, z, contourTopArea[seg + 2 * dir].Y / SCALE);
					point1 = new Point3D(contourTopArea[seg + 3 * dir].X / SCALE, z, contourTopArea[seg + 3 * dir].Y / SCALE);
					point2 = new Point3D(contourOutSegment[3].X / SCALE, contourOutSegment[3].Y / SCALE, h);
					point = Point3D.Multiply(point, isum);
					point1 = Point3D.Multiply(point1, isum);
					point2 = Point3D.Multiply(point2, isum);
					CreateTriangle(point, point1, point2, revert, vertices, normals, indices, textures);

					Point3D point9 = new Point3D(contourTopArea[seg + 3 * dir].X / SCALE, z, contourTopArea[seg + 3 * dir].Y / SCALE);
					point4 = new Point3D(contourOutSegment[4].X / SCALE, contourOutSegment[4].Y / SCALE, h);
					point5 = new Point3D(contourOutSegment[3].X / SCALE, contourOutSegment[3].Y / SCALE, h);
					point5 = Point3D.Multiply(point5, isum);
					point4 = Point3D.Multiply(point4, isum);
					CreateTriangle(Point3D.Multiply(point9, isum), point4, point5, revert, vertices, normals, indices, textures);
				}
			}
		}

		#endregion //Methods

	}
}
