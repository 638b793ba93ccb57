Imports System.ComponentModel
Imports SellaVia.Math

Namespace NetGen

    Public Delegate Sub FinishedEventHandler(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Triangulates a plane contour with openings. Start works in the background and raises
    ''' Finished (on the thread that called Start, where it has a synchronisation context); then
    ''' <see cref="Points"/> holds the vertices and <see cref="TraingleIndices"/> three indices
    ''' into them per triangle. No edge of the result is longer than <see cref="StepDistance"/>.
    ''' </summary>
    Public Interface INetGen
        Property Contour As List(Of PointD)
        ReadOnly Property Openings As List(Of List(Of PointD))
        Property StepDistance As Double
        ReadOnly Property Points As List(Of PointD)
        ReadOnly Property TraingleIndices As List(Of Integer)
        ReadOnly Property IsBusy As Boolean
        ReadOnly Property IsCanceled As Boolean
        ReadOnly Property HasErrors As Boolean
        Sub Start()
        Sub Cancel()
        Event Finished As FinishedEventHandler
    End Interface

    ''' <summary>
    ''' The constructor is private, so instances come only from GetNewNetGen, and each call returns
    ''' a new, independent triangulator.
    ''' </summary>
    Public NotInheritable Class NetGenFactory

        Private Sub New()
        End Sub

        Public Shared Function GetNewNetGen() As INetGen
            Return New EarClippingNetGen()
        End Function

    End Class

    ''' <summary>Ear clipping; each opening is first joined to the contour by a bridge to a vertex it sees.</summary>
    Friend Class EarClippingNetGen
        Implements INetGen

        ''' <summary>
        ''' There is one worker per instance, so calling Start again while IsBusy makes
        ''' RunWorkerAsync throw. Cancellation is cooperative: Triangulate checks it once per
        ''' clipping step.
        ''' </summary>
        Private WithEvents m_worker As New BackgroundWorker With {.WorkerSupportsCancellation = True}

        Public Property Contour As New List(Of PointD) Implements INetGen.Contour
        Public ReadOnly Property Openings As New List(Of List(Of PointD)) Implements INetGen.Openings
        Public Property StepDistance As Double Implements INetGen.StepDistance
        Public ReadOnly Property Points As New List(Of PointD) Implements INetGen.Points
        Public ReadOnly Property TraingleIndices As New List(Of Integer) Implements INetGen.TraingleIndices
        Public ReadOnly Property IsCanceled As Boolean Implements INetGen.IsCanceled
        Public ReadOnly Property HasErrors As Boolean Implements INetGen.HasErrors

        Public ReadOnly Property IsBusy As Boolean Implements INetGen.IsBusy
            Get
                Return m_worker.IsBusy
            End Get
        End Property

        Public Event Finished As FinishedEventHandler Implements INetGen.Finished

        Public Sub Start() Implements INetGen.Start
            ' The rings are subdivided on the calling thread before the worker starts. Adding or
            ' removing points, or changing StepDistance, after Start does not affect the run. Ring
            ' 0 is the contour; the rest are the openings in list order.
            Dim rings As New List(Of List(Of PointD)) From {Subdivide(Contour)}
            rings.AddRange(Openings.Select(AddressOf Subdivide))
            m_worker.RunWorkerAsync(rings)
        End Sub

        Public Sub Cancel() Implements INetGen.Cancel
            m_worker.CancelAsync()
        End Sub

        Private Sub OnDoWork(sender As Object, e As DoWorkEventArgs) Handles m_worker.DoWork
            e.Result = Triangulate(CType(e.Argument, List(Of List(Of PointD))), Function() m_worker.CancellationPending)
            ' Triangulate returns Nothing when it stops for cancellation. Setting e.Cancel makes
            ' the completion report Cancelled, so that Nothing is never read as a result.
            e.Cancel = m_worker.CancellationPending
        End Sub

        Private Sub OnCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_worker.RunWorkerCompleted
            ' This handler runs on the thread that called Start when that thread has a
            ' synchronisation context. The previous result is cleared first, so after a cancel or
            ' an error Points and TraingleIndices are empty, not stale.
            _IsCanceled = e.Cancelled
            _HasErrors = e.Error IsNot Nothing
            Points.Clear()
            TraingleIndices.Clear()
            If Not e.Cancelled AndAlso e.Error Is Nothing Then
                Dim result = CType(e.Result, Tuple(Of List(Of PointD), List(Of Integer)))
                Points.AddRange(result.Item1)
                TraingleIndices.AddRange(result.Item2)
            End If
            RaiseEvent Finished(Me, EventArgs.Empty)
        End Sub

        ' The ring with points put into every edge longer than StepDistance.
        Private Function Subdivide(ring As List(Of PointD)) As List(Of PointD)
            Dim result As New List(Of PointD)
            For i As Integer = 0 To ring.Count - 1
                Dim a = ring(i)
                Dim b = ring((i + 1) Mod ring.Count)
                ' Each edge from a to b, including the last edge that closes back to vertex 0, is
                ' split into equal pieces of at most StepDistance. For example, a=(0,0), b=(10,0)
                ' and StepDistance 4 give parts 3 and add (0,0), (3.33,0) and (6.67,0); b is added
                ' later as the start of the next edge. With StepDistance 0 or less, or a
                ' zero-length edge, only a is added.
                Dim parts As Integer = If(StepDistance > 0, CInt(System.Math.Ceiling(Distance(a, b) / StepDistance)), 1)
                For k As Integer = 0 To System.Math.Max(parts, 1) - 1
                    result.Add(If(k = 0, a, New PointD(a.X + (b.X - a.X) * k / parts, a.Y + (b.Y - a.Y) * k / parts)))
                Next
            Next
            Return result
        End Function

        ''' <summary>The vertices and the triangles (three indices each) of the first ring minus the others.</summary>
        Friend Shared Function Triangulate(rings As List(Of List(Of PointD)), canceled As Func(Of Boolean)) As Tuple(Of List(Of PointD), List(Of Integer))
            Dim points As New List(Of PointD)
            Dim ringIndices As New List(Of List(Of Integer))
            For r As Integer = 0 To rings.Count - 1
                ' Each ring gets consecutive indices into the shared points list, so an index in
                ' any ring, bridge or triangle always refers to points at that index.
                Dim indices = Enumerable.Range(points.Count, rings(r).Count).ToList()
                points.AddRange(rings(r))
                ' The contour runs counter-clockwise, the openings clockwise.
                If (SignedArea(points, indices) > 0) <> (r = 0) Then indices.Reverse()
                ringIndices.Add(indices)
            Next

            ' polygon starts as the contour's index list and is replaced by a longer list each
            ' time Bridge splices in a hole.
            Dim polygon As List(Of Integer) = ringIndices(0)
            ' Holes are joined in order of their largest X, the right-most hole first.
            For Each hole In ringIndices.Skip(1).OrderByDescending(Function(h) h.Max(Function(i) points(i).X))
                polygon = Bridge(points, polygon, hole, ringIndices)
            Next

            Dim triangles As New List(Of Integer)
            ' guard counts the vertices tested since the last ear. A full lap of n failures means
            ' no ear is left, and the exception is reported through HasErrors.
            Dim guard As Integer = 0
            Dim v As Integer = 0
            While polygon.Count > 3
                If canceled() Then Return Nothing
                Dim n As Integer = polygon.Count
                ' a, b and c are the vertex before position v, the vertex at v and the one after,
                ' wrapping around. v is not reset after a clip, so the search resumes near the
                ' last ear.
                Dim a = polygon((v + n - 1) Mod n), b = polygon(v Mod n), c = polygon((v + 1) Mod n)
                If IsEar(points, polygon, a, b, c) Then
                    triangles.AddRange({a, b, c})
                    ' Removing b shrinks the polygon by one, so the loop ends after n-3 ears, and
                    ' the last three indices are added as the final triangle.
                    polygon.RemoveAt(v Mod n)
                    guard = 0
                Else
                    v += 1
                    guard += 1
                    If guard > n Then Throw New InvalidOperationException("The contour cannot be triangulated.")
                End If
            End While
            triangles.AddRange(polygon)
            Return Tuple.Create(points, triangles)
        End Function

        ' Joins the hole to the polygon through its right-most vertex and the nearest polygon
        ' vertex that sees it (the segment between them crosses no edge of any ring).
        Private Shared Function Bridge(points As List(Of PointD), polygon As List(Of Integer), hole As List(Of Integer), rings As List(Of List(Of Integer))) As List(Of Integer)
            ' m is the hole position of the vertex with the largest X; on ties, the first such
            ' vertex in hole order is chosen.
            Dim m As Integer = hole.IndexOf(hole.OrderByDescending(Function(i) points(i).X).First())
            Dim hm = points(hole(m))
            Dim candidates = Enumerable.Range(0, polygon.Count).OrderBy(Function(k) Distance(points(polygon(k)), hm))
            ' Polygon vertices are tried nearest first. First throws InvalidOperationException
            ' when no vertex sees hm, which ends the run as an error.
            Dim p As Integer = candidates.First(Function(k) Not CrossesAnyEdge(points, polygon(k), hole(m), polygon, rings))
            ' The hole is walked once around from m back to m, and both bridge ends appear twice.
            ' For example, polygon [0,1,2,3] with p=1 and hole [4,5,6] with m=2 gives
            ' [0,1,6,4,5,6,1,2,3].
            Dim merged As New List(Of Integer)(polygon.Take(p + 1))
            merged.AddRange(hole.Skip(m))
            merged.AddRange(hole.Take(m + 1))
            merged.AddRange(polygon.Skip(p))
            Return merged
        End Function

        Private Shared Function CrossesAnyEdge(points As List(Of PointD), a As Integer, b As Integer, polygon As List(Of Integer), rings As List(Of List(Of Integer))) As Boolean
            ' rings still holds the unmerged contour and every hole, while polygon adds the
            ' bridges made so far, so a new bridge cannot cross an earlier one.
            For Each ring In rings.Concat({polygon})
                For i As Integer = 0 To ring.Count - 1
                    Dim c = ring(i), d = ring((i + 1) Mod ring.Count)
                    ' Edges that share an end with the tested segment are skipped, since they meet
                    ' it at that vertex.
                    If c = a OrElse c = b OrElse d = a OrElse d = b Then Continue For
                    If SegmentsCross(points(a), points(b), points(c), points(d)) Then Return True
                Next
            Next
            Return False
        End Function

        Private Shared Function IsEar(points As List(Of PointD), polygon As List(Of Integer), a As Integer, b As Integer, c As Integer) As Boolean
            ' For the counter-clockwise polygon, a positive cross product means b is a convex
            ' corner; reflex and collinear corners are never clipped.
            If Cross(points(a), points(b), points(c)) <= 0 Then Return False
            For Each i In polygon
                If i = a OrElse i = b OrElse i = c Then Continue For
                Dim q = points(i)
                ' Bridge vertices repeat; a copy at a corner of the triangle does not block it.
                If SamePoint(q, points(a)) OrElse SamePoint(q, points(b)) OrElse SamePoint(q, points(c)) Then Continue For
                ' The tests use >= 0, so a vertex lying on an edge of the triangle counts as
                ' inside and blocks the clip.
                If Cross(points(a), points(b), q) >= 0 AndAlso Cross(points(b), points(c), q) >= 0 AndAlso Cross(points(c), points(a), q) >= 0 Then Return False
            Next
            Return True
        End Function

        Private Shared Function SignedArea(points As List(Of PointD), ring As List(Of Integer)) As Double
            Dim area As Double = 0
            For i As Integer = 0 To ring.Count - 1
                Dim a = points(ring(i)), b = points(ring((i + 1) Mod ring.Count))
                area += a.X * b.Y - b.X * a.Y
            Next
            ' Shoelace formula: the result is positive for a counter-clockwise ring with Y
            ' pointing up and negative for a clockwise one.
            Return area / 2
        End Function

        Private Shared Function Cross(a As PointD, b As PointD, c As PointD) As Double
            ' Twice the signed area of triangle abc: positive when c lies to the left of the
            ' directed line from a to b.
            Return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)
        End Function

        Private Shared Function SegmentsCross(a As PointD, b As PointD, c As PointD, d As PointD) As Boolean
            ' Both sign products must be strictly negative, so segments that only touch, or that
            ' are collinear, do not count as crossing.
            Return System.Math.Sign(Cross(a, b, c)) * System.Math.Sign(Cross(a, b, d)) < 0 AndAlso
                   System.Math.Sign(Cross(c, d, a)) * System.Math.Sign(Cross(c, d, b)) < 0
        End Function

        Private Shared Function SamePoint(a As PointD, b As PointD) As Boolean
            ' Coordinates are compared exactly, with no tolerance.
            Return a.X = b.X AndAlso a.Y = b.Y
        End Function

        Private Shared Function Distance(a As PointD, b As PointD) As Double
            Return System.Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
        End Function

    End Class

End Namespace
