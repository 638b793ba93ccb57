Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace ViewGraphic

    ''' <summary>A world point (X, Y, Z) with its last screen position (XDraw, YDraw) set by vp_Viewport.TransformPoint.</summary>
    Public Class vp_Point
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Property XDraw As Single
        Public Property YDraw As Single

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.New(x, y)
            Me.Z = z
        End Sub

        Public Function Clone() As vp_Point
            Return CType(MemberwiseClone(), vp_Point)
        End Function
    End Class

    ''' <summary>Point functions of the drawing engine.</summary>
    Public Class Geo
        Public Shared Function Distance(p1 As vp_Point, p2 As vp_Point) As Double
            Return Distance(p1.X, p1.Y, p2.X, p2.Y)
        End Function

        Public Shared Function Distance(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
            Return System.Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        End Function

        Public Shared Sub Move(p As vp_Point, dx As Double, dy As Double)
            p.X += dx
            p.Y += dy
        End Sub

        ''' <summary>Rotates p about center by angle degrees (counter-clockwise).</summary>
        Public Shared Sub DrivePoint_DEG(p As vp_Point, center As vp_Point, angle As Double)
            Dim a = angle * System.Math.PI / 180, c = System.Math.Cos(a), s = System.Math.Sin(a)
            Dim dx = p.X - center.X, dy = p.Y - center.Y
            p.X = center.X + dx * c - dy * s
            p.Y = center.Y + dx * s + dy * c
        End Sub

        ''' <summary>Mirrors p across the line through basis at angle degrees.</summary>
        Public Shared Sub Mirror(p As vp_Point, basis As vp_Point, angle As Double)
            Dim a = 2 * angle * System.Math.PI / 180, c = System.Math.Cos(a), s = System.Math.Sin(a)
            Dim dx = p.X - basis.X, dy = p.Y - basis.Y
            p.X = basis.X + dx * c + dy * s
            p.Y = basis.Y + dx * s - dy * c
        End Sub

        ''' <summary>The point at distanceOfP1 from p1 on the line through p1 and p2; Nothing when both are one point.</summary>
        Public Shared Function GetPointOnLineWithDistance(p1 As vp_Point, p2 As vp_Point, distanceOfP1 As Double) As vp_Point
            Dim d = Distance(p1, p2)
            If d = 0 Then Return Nothing
            Dim f = distanceOfP1 / d
            Return New vp_Point(p1.X + f * (p2.X - p1.X), p1.Y + f * (p2.Y - p1.Y), p1.Z + f * (p2.Z - p1.Z))
        End Function

        ''' <summary>Even-odd test of point against the polygon (closed from the last to the first point).</summary>
        Public Shared Function PointInPolygon(points() As PointF, point As PointF) As Boolean
            If points Is Nothing OrElse points.Length < 3 Then Return False
            Dim inside = False
            Dim j = points.Length - 1
            For i = 0 To points.Length - 1
                If (points(i).Y > point.Y) <> (points(j).Y > point.Y) AndAlso
                   point.X < (points(j).X - points(i).X) * (point.Y - points(i).Y) / (points(j).Y - points(i).Y) + points(i).X Then
                    inside = Not inside
                End If
                j = i
            Next
            Return inside
        End Function
    End Class

    ''' <summary>Line width on screen (pixels) and on the printer (millimetres).</summary>
    Public Class vp_LineWidth
        Public Property Screen As Single = 1
        Public Property Printer As Single = 0.25F

        Public Sub New()
        End Sub

        Public Sub New(screen As Single, printer As Single)
            Me.Screen = screen
            Me.Printer = printer
        End Sub

        Public Shared Operator *(w As vp_LineWidth, factor As Double) As vp_LineWidth
            Return New vp_LineWidth(CSng(w.Screen * factor), CSng(w.Printer * factor))
        End Operator
    End Class

    ''' <summary>Base of every drawable object: a viewport, visibility, a tag and world bounds.</summary>
    Public MustInherit Class vp_ViewBase
        Implements IComposite(Of vp_ViewBase)

        Private mViewport As vp_Viewport

        Public Overridable Property Viewport As vp_Viewport
            Get
                Return mViewport
            End Get
            Set(value As vp_Viewport)
                mViewport = value
            End Set
        End Property

        Public Property Visible As Boolean = True
        Public Property Tag As Object

        ''' <summary>World rectangle; Y is the lowest and Y + Height the highest ordinate.</summary>
        Public MustOverride ReadOnly Property Bounds As RectangleF

        Public Overridable ReadOnly Property List As List(Of vp_ViewBase) Implements IComposite(Of vp_ViewBase).List
            Get
                Return Nothing
            End Get
        End Property

        Public MustOverride Sub Draw(ByRef objG As Graphics)
        Public MustOverride Sub Move(dx As Double, dy As Double)

        ''' <summary>Moves in space: in the plane as Move(dx, dy), and every point by dz.</summary>
        Public Overridable Sub Move(dx As Double, dy As Double, dz As Double)
            Move(dx, dy)
            For Each p In GetPoints()
                p.Z += dz
            Next
        End Sub
        ''' <summary>Rotates about DrivePoint by Angle degrees.</summary>
        Public MustOverride Sub Drive(DrivePoint As vp_Point, Angle As Double)
        ''' <summary>Mirrors across the line through BasisPoint at Angle degrees.</summary>
        Public MustOverride Sub Mirror(BasisPoint As vp_Point, Angle As Double)

        ''' <summary>Mirrors across the horizontal line through BasisPoint.</summary>
        Public Sub Mirror(BasisPoint As vp_Point)
            Mirror(BasisPoint, 0)
        End Sub
        ''' <summary>Scales about the origin.</summary>
        Public MustOverride Sub Scaling(sx As Double, sy As Double)

        Public Overridable Function Clone() As vp_ViewBase
            Return CType(MemberwiseClone(), vp_ViewBase)
        End Function

        ''' <summary>The world points that define the object.</summary>
        Friend Overridable Function GetPoints() As IEnumerable(Of vp_Point)
            Return New vp_Point() {}
        End Function

        Friend Overridable Sub WriteDXF(w As DxfWriter)
        End Sub

        Protected Shared Function BoundsOf(points As IEnumerable(Of vp_Point)) As RectangleF
            Dim first = True
            Dim l, b, r, t As Double
            For Each p In points
                If first Then
                    l = p.X : r = p.X : b = p.Y : t = p.Y : first = False
                Else
                    l = System.Math.Min(l, p.X) : r = System.Math.Max(r, p.X)
                    b = System.Math.Min(b, p.Y) : t = System.Math.Max(t, p.Y)
                End If
            Next
            Return RectangleF.FromLTRB(CSng(l), CSng(b), CSng(r), CSng(t))
        End Function
    End Class

    ''' <summary>Objects drawn with lines: colour, width, dash style and DXF colour, on a list of points.</summary>
    Public MustInherit Class VP_LineBase
        Inherits vp_ViewBase

        Protected mPoints As New List(Of vp_Point)

        Public Property LineColor As Color = Color.Black
        Public Property LineWidth As New vp_LineWidth
        Public Property LineStyle As DashStyle = DashStyle.Solid
        Public Property LineDashPattern As Single()
        ''' <summary>AutoCAD colour index written to DXF (7 = black/white).</summary>
        Public Property DXFColor As Byte = 7

        Public Sub SetLineWidth(screen As Single, printer As Single)
            LineWidth = New vp_LineWidth(screen, printer)
        End Sub

        Public Overrides ReadOnly Property Bounds As RectangleF
            Get
                Return BoundsOf(mPoints)
            End Get
        End Property

        Friend Overrides Function GetPoints() As IEnumerable(Of vp_Point)
            Return mPoints
        End Function

        Public Overrides Sub Move(dx As Double, dy As Double)
            For Each p In mPoints
                Geo.Move(p, dx, dy)
            Next
        End Sub

        Public Overrides Sub Drive(DrivePoint As vp_Point, Angle As Double)
            For Each p In mPoints
                Geo.DrivePoint_DEG(p, DrivePoint, Angle)
            Next
        End Sub

        Public Overrides Sub Mirror(BasisPoint As vp_Point, Angle As Double)
            For Each p In mPoints
                Geo.Mirror(p, BasisPoint, Angle)
            Next
        End Sub

        Public Overrides Sub Scaling(sx As Double, sy As Double)
            For Each p In mPoints
                p.X *= sx
                p.Y *= sy
            Next
        End Sub

        Public Overrides Function Clone() As vp_ViewBase
            Dim c = CType(MemberwiseClone(), VP_LineBase)
            c.mPoints = mPoints.Select(Function(p) p.Clone()).ToList()
            c.LineWidth = New vp_LineWidth(LineWidth.Screen, LineWidth.Printer)
            Return c
        End Function

        Protected Function MakePen(g As Graphics) As Pen
            Dim pen = Viewport.MakePen(g, LineColor, LineWidth)
            pen.DashStyle = LineStyle
            If LineDashPattern IsNot Nothing AndAlso LineDashPattern.Length > 0 Then pen.DashPattern = LineDashPattern
            Return pen
        End Function

        Protected Function ScreenPoints() As PointF()
            Dim r(mPoints.Count - 1) As PointF
            For i = 0 To mPoints.Count - 1
                Viewport.TransformPoint(mPoints(i))
                r(i) = New PointF(mPoints(i).XDraw, mPoints(i).YDraw)
            Next
            Return r
        End Function

        ''' <summary>True when the mouse is within 4 pixels of a drawn segment.</summary>
        Public Overridable Function IsMouseOver(e As MouseEventArgs) As Boolean
            If Not Visible OrElse Viewport Is Nothing Then Return False
            Dim pts = ScreenPoints()
            For i = 0 To pts.Length - 2
                If SegmentDistance(pts(i), pts(i + 1), e.X, e.Y) <= 4 Then Return True
            Next
            Return False
        End Function

        Protected Shared Function SegmentDistance(a As PointF, b As PointF, x As Single, y As Single) As Double
            Dim dx = b.X - a.X, dy = b.Y - a.Y
            Dim l2 = dx * dx + dy * dy
            Dim t = If(l2 = 0, 0, ((x - a.X) * dx + (y - a.Y) * dy) / l2)
            t = System.Math.Max(0, System.Math.Min(1, t))
            Return System.Math.Sqrt((a.X + t * dx - x) ^ 2 + (a.Y + t * dy - y) ^ 2)
        End Function
    End Class

    Public Class vp_Line
        Inherits VP_LineBase

        Public Sub New()
            mPoints.Add(New vp_Point)
            mPoints.Add(New vp_Point)
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.New()
            Me.Viewport = viewport
        End Sub

        Public ReadOnly Property StartPoint As vp_Point
            Get
                Return mPoints(0)
            End Get
        End Property

        Public ReadOnly Property EndPoint As vp_Point
            Get
                Return mPoints(1)
            End Get
        End Property

        Public Sub SetValue(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
            SetValue(x1, y1, 0, x2, y2, 0)
        End Sub

        Public Sub SetValue(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
            mPoints(0) = New vp_Point(x1, y1, z1)
            mPoints(1) = New vp_Point(x2, y2, z2)
        End Sub

        Public Sub SetValue(p1 As vp_Point, p2 As vp_Point)
            SetValue(p1.X, p1.Y, p1.Z, p2.X, p2.Y, p2.Z)
        End Sub

        Public Overrides Sub Draw(ByRef objG As Graphics)
            If Not Visible Then Exit Sub
            Dim pts = ScreenPoints()
            Using pen = MakePen(objG)
                objG.DrawLine(pen, pts(0), pts(1))
            End Using
        End Sub

        Friend Overrides Sub WriteDXF(w As DxfWriter)
            w.Line(mPoints(0), mPoints(1), DXFColor)
        End Sub
    End Class

    ''' <summary>Common point-list construction of vp_PolyLine and vp_Polygon.</summary>
    Public MustInherit Class vp_PointList
        Inherits VP_LineBase

        Default Public ReadOnly Property Item(index As Integer) As vp_Point
            Get
                Return mPoints(index)
            End Get
        End Property

        Public Property Point(index As Integer) As vp_Point
            Get
                Return mPoints(index)
            End Get
            Set(value As vp_Point)
                mPoints(index) = value
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mPoints.Count
            End Get
        End Property

        Public ReadOnly Property Collection As List(Of vp_Point)
            Get
                Return mPoints
            End Get
        End Property

        Public ReadOnly Property LastPoint As vp_Point
            Get
                Return If(mPoints.Count = 0, Nothing, mPoints(mPoints.Count - 1))
            End Get
        End Property

        ''' <summary>Replaces the points by count points at the origin.</summary>
        Public Sub CreatePoints(count As Integer)
            mPoints.Clear()
            For i = 1 To count
                mPoints.Add(New vp_Point)
            Next
        End Sub

        Public Sub SetPoint(index As Integer, x As Double, y As Double)
            mPoints(index) = New vp_Point(x, y)
        End Sub

        Public Sub SetPoint(index As Integer, x As Double, y As Double, z As Double)
            mPoints(index) = New vp_Point(x, y, z)
        End Sub

        ''' <summary>Point index becomes point index - 1 shifted by (dx, dy).</summary>
        Public Sub SetPointDelta(index As Integer, dx As Double, dy As Double)
            SetPointDelta(index, dx, dy, 0)
        End Sub

        Public Sub SetPointDelta(index As Integer, dx As Double, dy As Double, dz As Double)
            Dim p = mPoints(index - 1)
            mPoints(index) = New vp_Point(p.X + dx, p.Y + dy, p.Z + dz)
        End Sub

        Public Sub NewPoint(x As Double, y As Double)
            mPoints.Add(New vp_Point(x, y))
        End Sub

        Public Sub NewPoint(p As vp_Point)
            mPoints.Add(New vp_Point(p.X, p.Y, p.Z))
        End Sub

        ''' <summary>Adds the last point shifted by (dx, dy); the first point when there is none.</summary>
        Public Sub NewPointDelta(dx As Double, dy As Double)
            Dim p = If(LastPoint, New vp_Point)
            mPoints.Add(New vp_Point(p.X + dx, p.Y + dy))
        End Sub

        ''' <summary>
        ''' Continues from the last point along an arc about the centre (last point + (dx, dy)),
        ''' sweeping angle degrees (counter-clockwise when positive) in the given number of steps.
        ''' </summary>
        Public Sub CreateCurve(dx As Double, dy As Double, angle As Double, Optional segments As Integer = 10)
            Dim p = LastPoint
            If p Is Nothing OrElse segments < 1 Then Exit Sub
            Dim cx = p.X + dx, cy = p.Y + dy
            Dim r = System.Math.Sqrt(dx * dx + dy * dy)
            Dim a0 = System.Math.Atan2(p.Y - cy, p.X - cx)
            For i = 1 To segments
                Dim a = a0 + angle * System.Math.PI / 180 * i / segments
                mPoints.Add(New vp_Point(cx + r * System.Math.Cos(a), cy + r * System.Math.Sin(a)))
            Next
        End Sub

        Public Overridable Sub Clear()
            mPoints.Clear()
        End Sub

        Public Sub MoveTo(x As Double, y As Double)
            If mPoints.Count > 0 Then Move(x - mPoints(0).X, y - mPoints(0).Y)
        End Sub
    End Class

    Public Class vp_PolyLine
        Inherits vp_PointList

        Public Sub New()
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.Viewport = viewport
        End Sub

        Public Overrides Sub Draw(ByRef objG As Graphics)
            If Not Visible OrElse mPoints.Count < 2 Then Exit Sub
            Using pen = MakePen(objG)
                objG.DrawLines(pen, ScreenPoints())
            End Using
        End Sub

        Friend Overrides Sub WriteDXF(w As DxfWriter)
            w.PolyLine(mPoints, False, DXFColor)
        End Sub
    End Class

    Public Class vp_Polygon
        Inherits vp_PointList

        Public Property FillColor As Color = Color.Transparent

        Public Sub New()
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.Viewport = viewport
        End Sub

        Public Overrides Sub Draw(ByRef objG As Graphics)
            If Not Visible OrElse mPoints.Count < 2 Then Exit Sub
            Dim pts = ScreenPoints()
            Dim fill = Viewport.FillColor(FillColor)
            If fill.A > 0 AndAlso pts.Length > 2 Then
                Using b As New SolidBrush(fill)
                    objG.FillPolygon(b, pts)
                End Using
            End If
            Using pen = MakePen(objG)
                objG.DrawPolygon(pen, pts)
            End Using
        End Sub

        ''' <summary>True when the mouse is inside the polygon or near its outline.</summary>
        Public Overrides Function IsMouseOver(e As MouseEventArgs) As Boolean
            If Not Visible OrElse Viewport Is Nothing Then Return False
            Dim pts = ScreenPoints()
            If pts.Length > 2 AndAlso Geo.PointInPolygon(pts, New PointF(e.X, e.Y)) Then Return True
            If pts.Length > 1 AndAlso SegmentDistance(pts(pts.Length - 1), pts(0), e.X, e.Y) <= 4 Then Return True
            Return MyBase.IsMouseOver(e)
        End Function

        Friend Overrides Sub WriteDXF(w As DxfWriter)
            w.PolyLine(mPoints, True, DXFColor)
        End Sub
    End Class

    ''' <summary>A rectangle given by two opposite corner points, as a four-point polygon; it keeps its corners when rotated.</summary>
    Public Class vp_RectangleP
        Inherits vp_Polygon

        Public Sub New()
            CreatePoints(4)
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.New()
            Me.Viewport = viewport
        End Sub

        ''' <summary>Rectangle between the corners (x1, y1) and (x2, y2).</summary>
        Public Sub SetValue(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
            If mPoints.Count <> 4 Then CreatePoints(4)
            SetPoint(0, x1, y1)
            SetPoint(1, x2, y1)
            SetPoint(2, x2, y2)
            SetPoint(3, x1, y2)
        End Sub

        ''' <summary>Rectangle from the corner (x, y) with width and height.</summary>
        Public Sub SetValueC(x As Double, y As Double, width As Double, height As Double)
            SetValue(x, y, x + width, y + height)
        End Sub
    End Class

    ''' <summary>An axis-parallel rectangle; 034 draws a vp_Rectangle through the vp_RectangleP it is (TensionBarPartLength).</summary>
    Public Class vp_Rectangle
        Inherits vp_RectangleP

        Public Sub New()
        End Sub

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
        End Sub
    End Class

    Public Class vp_Circle
        Inherits VP_LineBase

        Public Property Radius As Double
        Public Property FillColor As Color = Color.Transparent

        Public Sub New()
            mPoints.Add(New vp_Point)
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.New()
            Me.Viewport = viewport
        End Sub

        Public ReadOnly Property Center As vp_Point
            Get
                Return mPoints(0)
            End Get
        End Property

        Public Sub SetValue(x As Double, y As Double, radius As Double)
            mPoints(0) = New vp_Point(x, y)
            Me.Radius = radius
        End Sub

        Public Overrides ReadOnly Property Bounds As RectangleF
            Get
                Return New RectangleF(CSng(Center.X - Radius), CSng(Center.Y - Radius), CSng(2 * Radius), CSng(2 * Radius))
            End Get
        End Property

        Public Overrides Sub Scaling(sx As Double, sy As Double)
            MyBase.Scaling(sx, sy)
            Radius *= System.Math.Abs(sx)
        End Sub

        Public Overrides Sub Draw(ByRef objG As Graphics)
            If Not Visible Then Exit Sub
            Viewport.TransformPoint(Center)
            Dim r = Viewport.ToScreen(Radius)
            Dim rect As New RectangleF(Center.XDraw - r, Center.YDraw - r, 2 * r, 2 * r)
            Dim fill = Viewport.FillColor(FillColor)
            If fill.A > 0 Then
                Using b As New SolidBrush(fill)
                    objG.FillEllipse(b, rect)
                End Using
            End If
            Using pen = MakePen(objG)
                objG.DrawEllipse(pen, rect)
            End Using
        End Sub

        Public Overrides Function IsMouseOver(e As MouseEventArgs) As Boolean
            If Not Visible OrElse Viewport Is Nothing Then Return False
            Viewport.TransformPoint(Center)
            Return System.Math.Sqrt((e.X - Center.XDraw) ^ 2 + (e.Y - Center.YDraw) ^ 2) <= Viewport.ToScreen(Radius) + 4
        End Function

        Friend Overrides Sub WriteDXF(w As DxfWriter)
            w.Circle(Center, Radius, DXFColor)
        End Sub
    End Class

    ''' <summary>A circular arc: centre, radius, start angle and sweep in degrees (counter-clockwise).</summary>
    Public Class vp_Arc
        Inherits VP_LineBase

        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property SweepAngle As Double

        Public Sub New()
            mPoints.Add(New vp_Point)
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.New()
            Me.Viewport = viewport
        End Sub

        Public ReadOnly Property Center As vp_Point
            Get
                Return mPoints(0)
            End Get
        End Property

        Public Sub SetValue(x As Double, y As Double, radius As Double, startAngle As Double, sweepAngle As Double)
            mPoints(0) = New vp_Point(x, y)
            Me.Radius = radius
            Me.StartAngle = startAngle
            Me.SweepAngle = sweepAngle
        End Sub

        Public Overrides ReadOnly Property Bounds As RectangleF
            Get
                Dim pts As New List(Of vp_Point)
                Dim n = 16
                For i = 0 To n
                    Dim a = (StartAngle + SweepAngle * i / n) * System.Math.PI / 180
                    pts.Add(New vp_Point(Center.X + Radius * System.Math.Cos(a), Center.Y + Radius * System.Math.Sin(a)))
                Next
                Return BoundsOf(pts)
            End Get
        End Property

        Public Overrides Sub Drive(DrivePoint As vp_Point, Angle As Double)
            MyBase.Drive(DrivePoint, Angle)
            StartAngle += Angle
        End Sub

        Public Overrides Sub Mirror(BasisPoint As vp_Point, Angle As Double)
            MyBase.Mirror(BasisPoint, Angle)
            StartAngle = 2 * Angle - (StartAngle + SweepAngle)
        End Sub

        Public Overrides Sub Scaling(sx As Double, sy As Double)
            MyBase.Scaling(sx, sy)
            Radius *= System.Math.Abs(sx)
        End Sub

        Public Overrides Sub Draw(ByRef objG As Graphics)
            If Not Visible OrElse Radius <= 0 Then Exit Sub
            Viewport.TransformPoint(Center)
            Dim r = Viewport.ToScreen(Radius)
            If r <= 0 Then Exit Sub
            Using pen = MakePen(objG)
                ' Screen y points down, so world angles turn the other way.
                objG.DrawArc(pen, Center.XDraw - r, Center.YDraw - r, 2 * r, 2 * r, CSng(-StartAngle), CSng(-SweepAngle))
            End Using
        End Sub

        Friend Overrides Sub WriteDXF(w As DxfWriter)
            Dim a0 = StartAngle, a1 = StartAngle + SweepAngle
            If SweepAngle < 0 Then
                a0 = a1
                a1 = StartAngle
            End If
            w.Arc(Center, Radius, a0, a1, DXFColor)
        End Sub
    End Class

    ''' <summary>A text at an insert point: alignment about the point, angle in radians, colour and font.</summary>
    Public Class vp_Text
        Inherits vp_ViewBase

        ''' <summary>Normal: the text turns with Angle; Parallel: the text always runs parallel to the screen's x axis.</summary>
        Public Enum DirectionTextAlign
            Normal = 0
            Parallel = 1
        End Enum

        Private mInsertPoint As New vp_Point

        Public Property ContentText As String = String.Empty
        Public Property Color As Color = Color.Black
        ''' <summary>Nothing means the viewport's font.</summary>
        Public Property Font As Font
        Public Property HorizontalAlignment As StringAlignment = StringAlignment.Near
        Public Property VerticalAlignment As StringAlignment = StringAlignment.Far
        ''' <summary>Counter-clockwise, in radians.</summary>
        Public Property Angle As Double
        ''' <summary>Shift in drawing units added after the transform.</summary>
        Public Property DrawOffset As PointF
        Public Property DirectionAlignment As DirectionTextAlign = DirectionTextAlign.Normal
        ''' <summary>Background drawn behind the text; transparent by default.</summary>
        Public Property FillColor As Color = Color.Transparent

        Public Sub New()
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.Viewport = viewport
        End Sub

        Public ReadOnly Property InsertPoint As vp_Point
            Get
                Return mInsertPoint
            End Get
        End Property

        Public Sub SetValue(x As Double, y As Double, text As String)
            SetValue(x, y, 0, text)
        End Sub

        Public Sub SetValue(x As Double, y As Double, text As String, font As Font)
            SetValue(x, y, 0, text)
            Me.Font = font
        End Sub

        Public Sub SetValue(x As Double, y As Double, z As Double, text As String)
            mInsertPoint = New vp_Point(x, y, z)
            ContentText = text
        End Sub

        Public Sub SetValue(x As Double, y As Double, z As Double, text As String, font As Font)
            SetValue(x, y, z, text)
            Me.Font = font
        End Sub

        Public Sub MoveTo(x As Double, y As Double)
            mInsertPoint.X = x
            mInsertPoint.Y = y
        End Sub

        Public Overrides ReadOnly Property Bounds As RectangleF
            Get
                Return New RectangleF(CSng(mInsertPoint.X), CSng(mInsertPoint.Y), 0, 0)
            End Get
        End Property

        Friend Overrides Function GetPoints() As IEnumerable(Of vp_Point)
            Return {mInsertPoint}
        End Function

        Public Overrides Sub Move(dx As Double, dy As Double)
            Geo.Move(mInsertPoint, dx, dy)
        End Sub

        Public Overrides Sub Drive(DrivePoint As vp_Point, Angle As Double)
            Geo.DrivePoint_DEG(mInsertPoint, DrivePoint, Angle)
            Me.Angle += Angle * System.Math.PI / 180
        End Sub

        Public Overrides Sub Mirror(BasisPoint As vp_Point, Angle As Double)
            Geo.Mirror(mInsertPoint, BasisPoint, Angle)
        End Sub

        Public Overrides Sub Scaling(sx As Double, sy As Double)
            mInsertPoint.X *= sx
            mInsertPoint.Y *= sy
        End Sub

        Public Overrides Function Clone() As vp_ViewBase
            Dim c = CType(MemberwiseClone(), vp_Text)
            c.mInsertPoint = mInsertPoint.Clone()
            Return c
        End Function

        Private Function Format() As StringFormat
            Dim f As New StringFormat()
            f.Alignment = HorizontalAlignment
            f.LineAlignment = VerticalAlignment
            Return f
        End Function

        Public Function MeasureString(g As Graphics) As SizeF
            Return g.MeasureString(ContentText, If(Font, Viewport.Font))
        End Function

        Public Overrides Sub Draw(ByRef objG As Graphics)
            If Not Visible OrElse String.IsNullOrEmpty(ContentText) Then Exit Sub
            Viewport.TransformPoint(mInsertPoint)
            Dim state = objG.Save()
            objG.TranslateTransform(mInsertPoint.XDraw + DrawOffset.X, mInsertPoint.YDraw + DrawOffset.Y)
            If DirectionAlignment = DirectionTextAlign.Normal AndAlso Angle <> 0 Then objG.RotateTransform(CSng(-Angle * 180 / System.Math.PI))
            Using b As New SolidBrush(Viewport.DrawColor(Color)), f = Format()
                Dim fill = Viewport.FillColor(FillColor)
                If fill.A > 0 Then
                    Dim size = objG.MeasureString(ContentText, If(Font, Viewport.Font))
                    Dim x = If(HorizontalAlignment = StringAlignment.Near, 0, If(HorizontalAlignment = StringAlignment.Center, -size.Width / 2, -size.Width))
                    Dim y = If(VerticalAlignment = StringAlignment.Near, 0, If(VerticalAlignment = StringAlignment.Center, -size.Height / 2, -size.Height))
                    Using back As New SolidBrush(fill)
                        objG.FillRectangle(back, x, y, size.Width, size.Height)
                    End Using
                End If
                objG.DrawString(ContentText, If(Font, Viewport.Font), b, 0, 0, f)
            End Using
            objG.Restore(state)
        End Sub

        Friend Overrides Sub WriteDXF(w As DxfWriter)
            w.Text(mInsertPoint, ContentText, If(Font, Viewport.Font), If(DirectionAlignment = DirectionTextAlign.Normal, Angle * 180 / System.Math.PI, 0))
        End Sub
    End Class

End Namespace
