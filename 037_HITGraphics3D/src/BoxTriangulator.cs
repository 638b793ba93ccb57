/*
 * Describes an axis-aligned box by a center point and a size vector and appends its faces to WPF
 * mesh collections. Each corner is the center plus the size scaled componentwise by ±0.5.
 * Triangulate adds one four-corner rectangle through MeshGeneratorBase.createRectangle for each
 * side flagged in ClosedSides, in the order left, right, front, back, top, bottom. The protected
 * triangulate does the same from passed-in values, and the other helpers scale the box or build a
 * rectangle from two opposite corners.
 */
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract;

namespace HIT.Graphics3D {

  internal class BoxTriangulator : AbstractTriangulator {
    #region Fields
    /// <summary>
    /// Null until EdgeSides is first read or set; the getter then fills it from ClosedSides.
    /// </summary>
    private EBoxSide? m_edgeSides;
    #endregion Fields

    #region Constructors
    protected BoxTriangulator() {
      // Every box starts with all six sides closed; the public constructor chains here before it
      // sets Center and Size.
      this.ClosedSides=EBoxSide.All;
    }
    public BoxTriangulator(Point3D center, Vector3D size):this() {
      this.Center=center;
      this.Size=size;
    }
    #endregion Constructors

    #region Properties
    public Point3D   Center { get; set; }
    public Vector3D  Size   { get; set; }

    public EBoxSide    ClosedSides {get;set;}
    public EBoxSide    EdgeSides {
      get {
        // Defaults lazily to the bitwise complement of ClosedSides, that is every flag not set
        // there. The value is cached on first read, so later changes to ClosedSides leave it as it
        // was; Triangulate does not read it.
        if (!m_edgeSides.HasValue) {
          this.EdgeSides=(EBoxSide)(~((int)this.ClosedSides));
        }
        return m_edgeSides.Value;
      }
      set {
        if (!object.Equals(m_edgeSides, value)) {
          m_edgeSides=value;
        }
      }
    }

    #region Vertices
    /// <summary>
    /// A to D lie at +0.5 of Size.Y and E to H at -0.5. With Center (0,0,0) and Size (2,4,6), A is
    /// (-1, 2, 3) and G is (1, -2, -3).
    /// </summary>
    public Point3D A {
      get {
        return projectPoint(
          this.Center, 
          this.Size, 
          new Vector3D(
            -0.5,  
             0.5,  
             0.5)
        );
      }
    }
    public Point3D B {
      get {
        return projectPoint(
          this.Center, 
          this.Size, 
          new Vector3D(
             0.5, 
             0.5, 
             0.5)
        );
      }
    }
    public Point3D C {
      get {
        return projectPoint(
          this.Center,
          this.Size,
          new Vector3D(
             0.5,
             0.5, 
            -0.5)
        );
      }
    }
    public Point3D D {
      get {
        return projectPoint(
          this.Center,
          this.Size,
          new Vector3D(
            -0.5,  
             0.5,  
            -0.5)
        );
      }
    }

    public Point3D E {
      get {
        return projectPoint(
          this.Center,
          this.Size,
          new Vector3D(
            -0.5, 
            -0.5,  
             0.5)
        );
      }
    }
    public Point3D F {
      get {
        return projectPoint(
          this.Center,
          this.Size,
          new Vector3D(
             0.5,  
            -0.5,  
             0.5)
        );
      }
    }
    public Point3D G {
      get {
        return projectPoint(
          this.Center,
          this.Size,
          new Vector3D(
             0.5,  
            -0.5,  
            -0.5)
        );
      }
    }
    public Point3D H {
      get {
        return projectPoint(
          this.Center,
          this.Size,
          new Vector3D(
            -0.5, 
            -0.5, 
            -0.5)
        );
      }
    }
    #endregion Vertices
    #endregion Properties

    #region Functions
    public override 
    void Triangulate(Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures) {
      // The four corners of each face share one coordinate: H, E, A, D of the left face all sit at
      // -0.5 of Size.X, and A, B, C, D of the top face at +0.5 of Size.Y. A side whose flag is not
      // set adds nothing.
      if ((this.ClosedSides&EBoxSide.Left)==EBoxSide.Left) {
        MeshGeneratorBase.createRectangle(this.H, this.E, this.A, this.D, true, vertices,normals,indices,textures);
      }
      if ((this.ClosedSides&EBoxSide.Right)==EBoxSide.Right) {
        MeshGeneratorBase.createRectangle(this.F, this.G, this.C, this.B, true, vertices,normals,indices,textures);
      }
      if ((this.ClosedSides&EBoxSide.Front)==EBoxSide.Front) {
        MeshGeneratorBase.createRectangle(this.E, this.F, this.B, this.A, true, vertices,normals,indices,textures);
      }
      if ((this.ClosedSides&EBoxSide.Back)==EBoxSide.Back) {
        MeshGeneratorBase.createRectangle(this.G, this.H, this.D, this.C, true, vertices,normals,indices,textures);
      }
      if ((this.ClosedSides&EBoxSide.Top)==EBoxSide.Top) {
        MeshGeneratorBase.createRectangle(this.A, this.B, this.C, this.D, true, vertices,normals,indices,textures);
      }
      if ((this.ClosedSides&EBoxSide.Bottom)==EBoxSide.Bottom) {
        MeshGeneratorBase.createRectangle(this.G, this.F, this.E, this.H, true, vertices,normals,indices,textures);
      }
    }
    /// <summary>
    /// Builds the same optional faces from explicit center, size and flags instead of the
    /// properties. Its lowercase corners are not the like-named properties: a to d lie at -0.5 of
    /// size.Y and e to h at +0.5.
    /// </summary>
    protected
    void triangulate(Point3D center,Vector3D size,EBoxSide closedSides,Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures) {

      Point3D a=projectPoint(center,size,new Vector3D(-0.5, -0.5, -0.5));
      Point3D b=projectPoint(center,size,new Vector3D(0.5,  -0.5, -0.5));
      Point3D c=projectPoint(center,size,new Vector3D(0.5,  -0.5,  0.5));
      Point3D d=projectPoint(center,size,new Vector3D(-0.5, -0.5,  0.5));
      Point3D e=projectPoint(center,size,new Vector3D(-0.5,  0.5, -0.5));
      Point3D f=projectPoint(center,size,new Vector3D(0.5,   0.5, -0.5));
      Point3D g=projectPoint(center,size,new Vector3D(0.5,   0.5,  0.5));
      Point3D h=projectPoint(center,size,new Vector3D(-0.5,  0.5,  0.5));

      if ((closedSides&EBoxSide.Left)==EBoxSide.Left) {
        MeshGeneratorBase.createRectangle(h,e,a,d,true,vertices,normals,indices,textures);
      }
      if ((closedSides&EBoxSide.Right)==EBoxSide.Right) {
        MeshGeneratorBase.createRectangle(f,g,c,b,true,vertices,normals,indices,textures);
      }
      if ((closedSides&EBoxSide.Front)==EBoxSide.Front) {
        MeshGeneratorBase.createRectangle(e,f,b,a,true,vertices,normals,indices,textures);
      }
      if ((closedSides&EBoxSide.Back)==EBoxSide.Back) {
        MeshGeneratorBase.createRectangle(g,h,d,c,true,vertices,normals,indices,textures);
      }
      if ((closedSides&EBoxSide.Top)==EBoxSide.Top) {
        MeshGeneratorBase.createRectangle(a,b,c,d,true,vertices,normals,indices,textures);
      }
      if ((closedSides&EBoxSide.Bottom)==EBoxSide.Bottom) {
        MeshGeneratorBase.createRectangle(g,f,e,h,true,vertices,normals,indices,textures);
      }
    }

    protected
    Point3D projectPoint(Point3D source,Vector3D translation,Vector3D projection) {
      // The matrix carries projection on its diagonal, so each component of translation is
      // multiplied by the matching component of projection. Example: source (1,1,1), translation
      // (2,4,6), projection (0.5,-0.5,0.5) gives (2,-1,4).
      return source+Vector3D.Multiply(translation,new Matrix3D(projection.X,0,0,0,0,projection.Y,0,0,0,0,projection.Z,0,0,0,0,0));
    }
    protected
    Point3D projectPoint(Point3D source,Vector3D translation) {
      // With an identity diagonal this overload returns source plus translation unchanged.
      return source+Vector3D.Multiply(translation,new Matrix3D(1,0,0,0,0,1,0,0,0,0,1,0,0,0,0,0));
    }

    public
    void scale(double value) {
      // Only Size changes and Center stays, so the box grows or shrinks about its center: Size
      // (2,2,2) scaled by 1.5 becomes (3,3,3).
      this.Size*=value;
    }
    public
    Point3D mid(Point3D p1,Point3D p2) {
      return new Point3D((p1.X+p2.X)/2,(p1.Y+p2.Y)/2,(p1.Z+p2.Z)/2);
    }
    protected 
    void createRectangle(Point3D corner1, Point3D corner2, bool showsFront, Point3DCollection points, Vector3DCollection normals, Int32Collection indices, PointCollection textures) {

      // v is half the vector from corner1 to corner2 and m their midpoint; each matrix flips signs
      // of v to reach one corner from m. For corners (0,0,0) and (2,0,2), v and m are both
      // (1,0,1), and p1 to p4 come out as (0,0,0), (2,0,0), (2,0,2), (0,0,2).
      Vector3D v = (corner2-corner1)/2;
      Point3D  m = mid(corner1,corner2);

      Point3D p1=m+Vector3D.Multiply(v,new Matrix3D(-1,0, 0,0,  0,0, 0,0, 0,0,-1,0, 0,0,0,0));
      Point3D p2=m+Vector3D.Multiply(v,new Matrix3D( 1,0, 0,0,  0,-1,0,0, 0,0,-1,0, 0,0,0,0));
      Point3D p3=m+Vector3D.Multiply(v,new Matrix3D( 1,0, 0,0,  0,-1,0,0, 0,0, 1,0, 0,0,0,0));
      Point3D p4=m+Vector3D.Multiply(v,new Matrix3D(-1,0, 0,0,  0,-1,0,0, 0,0, 1,0, 0,0,0,0));

      MeshGeneratorBase.createRectangle(p1, p2, p3, p4, showsFront, points, normals, indices, textures);
    }
    protected 
    void createRectangle(Point3D corner1, Point3D corner2, Point3DCollection points, Vector3DCollection normals, Int32Collection indices, PointCollection textures) {
      // Same as the overload above, with showsFront fixed to true.
      this.createRectangle(corner1, corner2, true, points, normals, indices, textures);
    }
    #endregion Functions
  }
}
