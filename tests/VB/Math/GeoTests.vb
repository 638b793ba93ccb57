Imports SellaVia.Math

Public Class GeoTests

    <Fact>
    Public Sub CutLines_GivesTheCrossingOfTwoSegments()
        ' The two segments are the diagonals of a 4 by 4 square, so they cross at its centre, (2,
        ' 2).
        Dim p = Geo.CutLines(New PointD(0, 0), New PointD(4, 4), New PointD(0, 4), New PointD(4, 0))
        Assert.Equal(2.0, p.X, 9)
        Assert.Equal(2.0, p.Y, 9)
    End Sub

    <Fact>
    Public Sub PointInPolygon_InsideOutsideAndOnTheEdge()
        ' The square runs counter-clockwise from the origin. (1, 1) lies inside and (5, 1) lies
        ' past the right side. (4, 2) sits exactly on the right edge, so the third argument alone
        ' decides whether a point on the boundary counts as inside.
        Dim square = {New PointD(0, 0), New PointD(4, 0), New PointD(4, 4), New PointD(0, 4)}
        Assert.True(Geo.PointInPolygon(square, New PointD(1, 1)))
        Assert.False(Geo.PointInPolygon(square, New PointD(5, 1)))
        Assert.True(Geo.PointInPolygon(square, New PointD(4, 2), True))
        Assert.False(Geo.PointInPolygon(square, New PointD(4, 2), False))
    End Sub

    <Fact>
    Public Sub GetPolygonArea_IsSignedByOrientation()
        ' The 2 by 1 rectangle runs counter-clockwise and gives +2. Reversing its vertices makes
        ' it clockwise and flips the sign, so callers can read the orientation from the sign.
        Dim ccw = {New PointD(0, 0), New PointD(2, 0), New PointD(2, 1), New PointD(0, 1)}
        Assert.Equal(2.0, Geo.GetPolygonArea(ccw), 9)
        Assert.Equal(-2.0, Geo.GetPolygonArea(ccw.Reverse().ToArray()), 9)
    End Sub

    <Fact>
    Public Sub PolygonIntersectionArea_KeepsFractionalCoordinates()
        ' The layer from x = 10.2 overlaps the 10.8 wide slab by 0.6 over its height of 6.
        Dim slab As New List(Of Drawing.PointF) From {New Drawing.PointF(0, 0), New Drawing.PointF(10.8F, 0), New Drawing.PointF(10.8F, 10), New Drawing.PointF(0, 10)}
        ' The layer spans x 10.2 to 20 and y 2 to 8, so the overlap is (10.8 - 10.2) * (8 - 2) =
        ' 0.6 * 6 = 3.6. Three decimals leave room for the single-precision PointF values.
        Dim layer As New List(Of Drawing.PointF) From {New Drawing.PointF(10.2F, 2), New Drawing.PointF(20, 2), New Drawing.PointF(20, 8), New Drawing.PointF(10.2F, 8)}
        Assert.Equal(3.6, PolygonIntersection.GetPolygonIntersectionArea(slab, layer), 3)
    End Sub

    <Fact>
    Public Sub EquationSolver2D_SolvesARegularSystemAndFlagsSingularOnes()
        ' x + 2y = 5, 3x - y = 1  ->  x = 1, y = 2
        Dim s As New EquationSolver2D(1, 2, 5, 3, -1, 1)
        ' The determinant 1 * (-1) - 2 * 3 = -7 is not zero, so there is exactly one solution.
        ' Both later systems have 1 * 2 - 1 * 2 = 0, and their right-hand sides decide between no
        ' solution and infinitely many.
        Assert.Equal(EquationSolver2D.SolutionState.solved, s.SolutionStatus)
        Assert.Equal(1.0, s.X, 9)
        Assert.Equal(2.0, s.Y, 9)
        ' parallel lines: x + y = 1, 2x + 2y = 3
        Assert.Equal(EquationSolver2D.SolutionState.noSolution, New EquationSolver2D(1, 1, 1, 2, 2, 3).SolutionStatus)
        ' the same line twice
        Assert.Equal(EquationSolver2D.SolutionState.infiniteSolutions, New EquationSolver2D(1, 1, 1, 2, 2, 2).SolutionStatus)
    End Sub

    <Fact>
    Public Sub DrivePoint_RotatesAboutTheBasePoint()
        Dim p As New PointD(2, 1, 0)
        ' Only the third angle is non-zero and the point stays in the XY plane. The offset (1, 0)
        ' from the base point turns 90 degrees to (0, 1), and p is changed in place to (1, 2).
        Geo.DrivePointXYZ_DEG(p, New PointD(1, 1, 0), 0, 0, 90)
        Assert.Equal(1.0, p.X, 9)
        Assert.Equal(2.0, p.Y, 9)
    End Sub

    <Fact>
    Public Sub Mirror_ReflectsAboutAnInclinedAxisThroughTheBasePoint()
        ' Axis through (1,0) at 45 degrees: y = x - 1. The point (1,2) reflects to (3,0).
        Dim p As New PointD(1, 2)
        ' Mirror changes p in place. On the axis y = x - 1 a point maps to (y + 1, x - 1), so (1,
        ' 2) goes to (3, 0). Four decimals absorb the trigonometric rounding.
        Geo.Mirror(p, New PointD(1, 0), 45)
        Assert.Equal(3.0, p.X, 4)
        Assert.Equal(0.0, p.Y, 4)
    End Sub

End Class
