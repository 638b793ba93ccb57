' Traces the overlap of a "facing" and a "base" outline, whose orientation the constructor unifies
' by area sign. Each scan walks one outline's edges and records every vertex with an inside flag
' for the other polygon. It adds the crossings with the other outline, sorted along the edge, plus
' an outside midpoint wherever the path between two recorded points leaves the other polygon.
' MergeListen then walks the two annotated lists, following inside runs and jumping to the other
' list at crossing points, and stores the traced outline in ListIntersection. TestIntersectLines
' passes each crossing to the scans through the field m_IntersectPointF.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Friend Class cIntersectionLayers
    Implements IDisposable

#Region "Member"
    Private m_LayerFacingSlab As List(Of PointF)
    Private m_LayerBaseSlab As List(Of PointF)
    Private m_ListIntersection As List(Of PointF)
    ''' <summary>
    ''' Holds the crossing found by the last TestIntersectLines call that returned True. It is read
    ''' right after that call.
    ''' </summary>
    Private m_IntersectPointF As PointF = PointF.Empty
    ''' <summary>
    ''' Each outline's vertices plus inserted crossings and midpoints, each flagged as inside the
    ''' other polygon or not.
    ''' </summary>
    Private m_FaceSlabListe As New List(Of cItem)
    Private m_BaseSlabListe As New List(Of cItem)
    Private m_FinalListe As New List(Of cItem)
    ''' <summary>
    ''' Counts the outside midpoints inserted by each scan. The counts are only ever incremented.
    ''' </summary>
    Private _addpointF As Integer
    Private _addpointB As Integer
    Private _isPolygonIntersection As Boolean = False
#End Region
#Region "Ctor"
    Public Sub New(locList_F As List(Of PointF), locList_B As List(Of PointF))
        ' Both lists are reversed in place when cPolygon.Area is negative, so they enter the scans
        ' with the same area sign. A zero area leaves a list as given.
        locList_F = TestForCounterClockwiseRotationOfPolygon(locList_F)
        locList_B = TestForCounterClockwiseRotationOfPolygon(locList_B)

        m_LayerFacingSlab = locList_F
        m_LayerBaseSlab = locList_B

        ' The scans fill FaceSlabListe and BaseSlabListe, which MergeListen and
        ' SetPolygonIntersection then read, so this order is required.
        FirstScanNew()
        SecondScanNew()
        MergeListen(FaceSlabListe, BaseSlabListe)
        SetPolygonIntersection(FaceSlabListe, BaseSlabListe)
    End Sub
    Private Shared Function TestForCounterClockwiseRotationOfPolygon(ByVal PointList As List(Of PointF)) As List(Of PointF)
        Dim cp As New cPolygon(PointList)
        If cp.Area < 0 Then
            PointList.Reverse()
        End If
        cp.Dispose()
        Return PointList
    End Function

#End Region
#Region "Readonly Property"
    Public Property ListIntersection As List(Of PointF)
        Get
            Return m_ListIntersection
        End Get
        Set(value As List(Of PointF))
            m_ListIntersection = value
        End Set
    End Property
    Private ReadOnly Property LayerBaseSlab As List(Of PointF)
        Get
            Return m_LayerBaseSlab
        End Get
    End Property
    Private ReadOnly Property LayerFacingSlab As List(Of PointF)
        Get
            Return m_LayerFacingSlab
        End Get
    End Property
    Public Property IsPolygonIntersection As Boolean
        Get
            Return _isPolygonIntersection
        End Get
        Set(value As Boolean)
            _isPolygonIntersection = value
        End Set
    End Property

#End Region
#Region "Methods"
    Private Sub FirstScanNew()
        Dim aLine0PointF As PointF = PointF.Empty
        Dim aLine1PointF As PointF = PointF.Empty
        Dim bLine0PointF As PointF = PointF.Empty
        Dim bLine1PointF As PointF = PointF.Empty

        ' Facing vertices are tested against the base polygon, and locPath serves the on-outline
        ' test.
        Dim locPoly As cPolygon = GetPolyObjFromSlabLayer(LayerBaseSlab)
        Dim locPath As GraphicsPath = locGraphicsPath(LayerBaseSlab)

        Dim aLIndex As Integer = 0
        Dim bLIndex As Integer = 0
        Dim intersectDic As New SortedDictionary(Of Single, c_sortItem)

        Do
            aLine0PointF = LayerFacingSlab(aLIndex)
            ' Mod wraps the last vertex to the first, so the closing edge is scanned too.
            aLine1PointF = LayerFacingSlab((aLIndex + 1) Mod LayerFacingSlab.Count)
            Dim isInPoly As Boolean = locPoly.IsPointInsidePolygon(aLine0PointF.X, aLine0PointF.Y)
            ' A vertex on the base outline counts as inside, because the angle test may reject
            ' it.
            If isInPoly = False Then isInPoly = IsPointOnOuterPath(aLine0PointF, locPath)
            FaceSlabListe.Add(New cItem With {.IsInPoly = isInPoly, .Punkt = aLine0PointF})
            ' The dictionary is keyed by distance from the edge start, so iterating it yields one
            ' edge's crossings in order along that edge. A second crossing at the same Single
            ' distance is dropped.
            intersectDic.Clear()
            bLIndex = 0
            Do
                bLine0PointF = LayerBaseSlab(bLIndex)
                bLine1PointF = LayerBaseSlab((bLIndex + 1) Mod LayerBaseSlab.Count)
                If TestIntersectLines(aLine0PointF, aLine1PointF, bLine0PointF, bLine1PointF) Then
                    Dim locItem As New c_sortItem With {.Dist = Distanz2PointsF(Me.m_IntersectPointF, aLine0PointF), .Punkt = Me.m_IntersectPointF}
                    If Not intersectDic.ContainsKey(Distanz2PointsF(Me.m_IntersectPointF, aLine0PointF)) Then
                        intersectDic.Add(locItem.Dist, locItem)
                    End If
                End If
                bLIndex += 1
            Loop While bLIndex < LayerBaseSlab.Count

            If intersectDic.Count > 0 Then
                Dim ptList As PointF = PointF.Empty
                Dim ptList_next As PointF = PointF.Empty
                Dim IsPointh_nextOnThisPathValide As Boolean = False
                For Each item As KeyValuePair(Of Single, c_sortItem) In intersectDic
                    ' The previous point is the last entry added, which is either the edge start
                    ' or the previous crossing.
                    ptList = FaceSlabListe(FaceSlabListe.Count - 1).Punkt
                    ptList_next = item.Value.Punkt
                    IsPointh_nextOnThisPathValide = IsNextPointOnThisPathValide(ptList, ptList_next, locPoly)
                    ' If the midpoint between the previous point and this crossing lies outside
                    ' the other polygon, an outside marker is inserted. This lets MergeListen see
                    ' where the edge leaves the overlap between two boundary points.
                    If Not (IsPointh_nextOnThisPathValide) Then
                        FaceSlabListe.Add(New cItem With {.IsInPoly = IsPointh_nextOnThisPathValide, .Punkt = New PointF((ptList.X + ptList_next.X) / 2, (ptList.Y + ptList_next.Y) / 2)})
                        _addpointF += 1
                    End If
                    ' Crossings lie on the base outline, so they are always flagged inside.
                    FaceSlabListe.Add(New cItem With {.IsInPoly = True, .Punkt = item.Value.Punkt})
                Next

            End If
            aLIndex += 1
        Loop While aLIndex < LayerFacingSlab.Count

        locPoly.Dispose()
        locPath.Dispose()
        ' The property is read-only, so the list is cleared and refilled rather than replaced.
        Dim intList As List(Of cItem) = RemoveDoubleItems(FaceSlabListe)
        FaceSlabListe.Clear()
        For i As Integer = 0 To intList.Count - 1
            FaceSlabListe.Add(intList.Item(i))
        Next

    End Sub
    Private Sub SecondScanNew()
        Dim aLine0PointF As PointF = PointF.Empty
        Dim aLine1PointF As PointF = PointF.Empty
        Dim bLine0PointF As PointF = PointF.Empty
        Dim bLine1PointF As PointF = PointF.Empty

        Dim locPoly As cPolygon = GetPolyObjFromSlabLayer(LayerFacingSlab)
        Dim locPath As GraphicsPath = locGraphicsPath(LayerFacingSlab)

        Dim aLIndex As Integer = 0
        Dim bLIndex As Integer = 0
        Dim intersectDic As New SortedDictionary(Of Single, c_sortItem)
        Do
            ' Here bLIndex walks the base outline and aLIndex the facing one, the reverse of
            ' FirstScanNew. Otherwise the steps match, with the facing polygon as reference.
            aLine0PointF = LayerBaseSlab(bLIndex)
            aLine1PointF = LayerBaseSlab((bLIndex + 1) Mod LayerBaseSlab.Count)
            Dim isInPoly As Boolean = locPoly.IsPointInsidePolygon(aLine0PointF.X, aLine0PointF.Y)
            If isInPoly = False Then isInPoly = IsPointOnOuterPath(aLine0PointF, locPath)
            BaseSlabListe.Add(New cItem With {.IsInPoly = isInPoly, .Punkt = aLine0PointF})


            intersectDic.Clear()
            aLIndex = 0
            Do
                bLine0PointF = LayerFacingSlab(aLIndex)
                bLine1PointF = LayerFacingSlab((aLIndex + 1) Mod LayerFacingSlab.Count)
                If TestIntersectLines(aLine0PointF, aLine1PointF, bLine0PointF, bLine1PointF) Then
                    Dim locItem As New c_sortItem With {.Dist = Distanz2PointsF(Me.m_IntersectPointF, aLine0PointF), .Punkt = Me.m_IntersectPointF}
                    If Not intersectDic.ContainsKey(Distanz2PointsF(Me.m_IntersectPointF, aLine0PointF)) Then
                        intersectDic.Add(locItem.Dist, locItem)
                    End If
                End If
                aLIndex += 1
            Loop While aLIndex < LayerFacingSlab.Count


            Dim ptList As PointF = PointF.Empty
            Dim ptList_next As PointF = PointF.Empty
            Dim IsPointh_nextOnThisPathValide As Boolean = False
            If intersectDic.Count > 0 Then
                For Each item As KeyValuePair(Of Single, c_sortItem) In intersectDic
                    ptList = BaseSlabListe(BaseSlabListe.Count - 1).Punkt
                    ptList_next = item.Value.Punkt
                    IsPointh_nextOnThisPathValide = IsNextPointOnThisPathValide(ptList, ptList_next, locPoly)

                    If Not (IsPointh_nextOnThisPathValide) Then
                        Me.BaseSlabListe.Add(New cItem With {.IsInPoly = IsPointh_nextOnThisPathValide, .Punkt = New PointF((ptList.X + ptList_next.X) / 2, (ptList.Y + ptList_next.Y) / 2)})
                        _addpointB += 1
                    End If

                    Me.BaseSlabListe.Add(New cItem With {.IsInPoly = True, .Punkt = item.Value.Punkt})
                Next
            End If
            bLIndex += 1
        Loop While bLIndex < LayerBaseSlab.Count

        locPoly.Dispose()
        locPath.Dispose()
        Dim intList As List(Of cItem) = RemoveDoubleItems(BaseSlabListe)
        BaseSlabListe.Clear()
        For i As Integer = 0 To intList.Count - 1
            Me.BaseSlabListe.Add(intList.Item(i))
        Next

    End Sub
    ''' <summary>
    ''' Keeps the first item for each point in the original order. Matching uses exact PointF
    ''' equality, with no tolerance.
    ''' </summary>
    Private Shared Function RemoveDoubleItems(ByVal List As List(Of cItem)) As List(Of cItem)
        Dim intersectDic As New Dictionary(Of PointF, cItem)
        Dim locList As New List(Of cItem)
        For Each item As cItem In List
            If intersectDic.ContainsKey(item.Punkt) = False Then
                intersectDic.Add(item.Punkt, item)
                locList.Add(item)
            End If
        Next
        Return locList

    End Function
    Private Sub MergeListen(ByVal liste1 As List(Of cItem), ByVal liste2 As List(Of cItem))
        ' Slot 0 is the facing list and slot 1 the base list. The local array hides the property
        ' of the same name.
        Dim FaceSlabListe(1) As List(Of cItem)
        FaceSlabListe(0) = liste1
        FaceSlabListe(1) = liste2
        Dim Liste As Integer = 0         '0-Liste1; 1-Liste2
        Dim Index As Integer = 0         'Index in Liste1
        Dim Temp_Liste As New List(Of PointF)
        Dim Bool As Boolean = False
        Dim insideCount = 0
        For i As Integer = 0 To FaceSlabListe(0).Count - 1
            If FaceSlabListe(0)(i).IsInPoly = True Then
                insideCount += 1
            End If
        Next
        '1.Abfrage
        If (insideCount = 0 Or insideCount = FaceSlabListe(0).Count) Then

            ' If no facing entry is inside, the whole base list is the result. If every facing
            ' entry is inside, the whole facing list is the result.
            If insideCount = 0 Then
                Liste = 1
            Else : Liste = 0
            End If
            For i As Integer = 0 To FaceSlabListe(Liste).Count - 1
                Temp_Liste.Add(FaceSlabListe(Liste)(i).Punkt)
            Next
            ListIntersection = Temp_Liste
            Exit Sub
        Else
            '2.Abfrage
            GoTo 1
0:
            ' Labels 0 and 1 form a loop that advances Index to the first facing entry flagged
            ' inside.
            Index += 1
1:
            If FaceSlabListe(Liste)(Index).IsInPoly = False And Index < FaceSlabListe(Liste).Count Then
                GoTo 0
            End If

            If Index < FaceSlabListe(Liste).Count Then
                ' This entry becomes Temp_Liste(0), and the walk ends when it comes back to this
                ' point.
                Temp_Liste.Add(FaceSlabListe(Liste)(Index).Punkt)
            Else
2:
                'Jetzt kommen wir von Liste1 --> Liste2
                Liste = 1
                ' Fallback path: the start is searched in the base list instead.
                Index = 0
                Do While FaceSlabListe(Liste)(Index).IsInPoly = False Or Index < FaceSlabListe(Liste).Count
                    Index += 1
                Loop
3:
                If Index < FaceSlabListe(Liste).Count Then
                    Temp_Liste.Add(FaceSlabListe(Liste)(Index).Punkt)
                    ' If more points than both lists hold together are collected, the walk is not
                    ' closing, and an exception is raised.
                    If Temp_Liste.Count > liste1.Count + liste2.Count Then

                        Throw New Exception($"Please check your Geometrie.{Environment.NewLine}It was not possible to calculate a intersection area")
                    End If
                End If
                GoTo 20
            End If
20:
            Index += 1
            Index = Index Mod FaceSlabListe(Liste).Count
            ' The first closing check compares exactly, while the later ones allow 0.01 per axis.
            Bool = FaceSlabListe(Liste)(Index).Punkt.X = Temp_Liste(0).X And FaceSlabListe(Liste)(Index).Punkt.Y = Temp_Liste(0).Y
            Dim iii = 0
            ' Each pass follows one inside run on the current list, then switches to the other
            ' list at the run's last point.
            Do Until Bool = True
                iii += 1
30:
                Do Until FaceSlabListe(Liste)(Index).IsInPoly = False Or Bool = True
                    Temp_Liste.Add(FaceSlabListe(Liste)(Index).Punkt)
                    Index += 1
                    Index = Index Mod FaceSlabListe(Liste).Count
                    Bool = IsPointF_1_NearlyEqualTo_PointF_2(FaceSlabListe(Liste)(Index).Punkt, Temp_Liste(0))
                Loop
                'jetzt kommen wir von Liste 2 --> Liste1
                If Bool = False Then
                    ' Toggles between 0 and 1.
                    Liste = ((Liste + 1) Mod 2)
                    ' Finds the last collected point in the other list. If it is not there,
                    ' trailing points are dropped until one matches, then the walk continues after
                    ' that match.
                    Index = FindIndexInListe(Temp_Liste(Temp_Liste.Count - 1), FaceSlabListe(Liste))
                    Do While Index < 0
                        Temp_Liste.RemoveAt(Temp_Liste.Count - 1)
                        Index = FindIndexInListe(Temp_Liste(Temp_Liste.Count - 1), FaceSlabListe(Liste))
                    Loop
                    Index += 1
                    Index = Index Mod FaceSlabListe(Liste).Count
                End If
                Bool = IsPointF_1_NearlyEqualTo_PointF_2(FaceSlabListe(Liste)(Index).Punkt, Temp_Liste(0))
                ' Caps the passes at the total entry count, so the walk stops even if it never
                ' returns to the start.
                If iii > liste1.Count + liste2.Count Then
                    Exit Do
                End If
            Loop
            ListIntersection = Temp_Liste
        End If

    End Sub
    ''' <summary>
    ''' Returns the first index whose point equals Punkt exactly or within 0.001 on both axes, else
    ''' -1. For example, (1.0005, 2) matches (1, 2).
    ''' </summary>
    Private Function FindIndexInListe(ByVal Punkt As PointF, ByVal s As List(Of cItem)) As Integer
        For i As Integer = 0 To s.Count - 1
            If Not s(i).Punkt.Equals(Punkt) Then
                If Not IsEqual(s(i).Punkt.X, Punkt.X) Then Continue For
                If Not IsEqual(s(i).Punkt.Y, Punkt.Y) Then Continue For
            End If
            Return i
        Next
        Return -1
    End Function
    Private Shared Function IsEqual(ByVal value1 As Double, ByVal value2 As Double) As Boolean
        Return System.Math.Abs(value1 - value2) <= 0.001
    End Function
    Private Shared Function IsPointF_1_NearlyEqualTo_PointF_2(ByVal P0 As PointF, P1 As PointF) As Boolean
        ' The tolerance is per axis, a square rather than a circle: (1,1) and (1.009, 0.991) count
        ' as equal.
        If (System.Math.Abs(P0.X - P1.X) <= 0.01 AndAlso System.Math.Abs(P0.Y - P1.Y) <= 0.01) Then Return True Else Return False
    End Function
    ''' <summary>
    ''' The inside tests run against the outline's own coordinates, fractions included.
    ''' </summary>
    Private Shared Function GetPolyObjFromSlabLayer(ByVal Slab As List(Of PointF)) As cPolygon

        Dim locPolygon As New cPolygon
        locPolygon.Clear()
        For i As Integer = 0 To Slab.Count - 1
            locPolygon.AddItem(Slab(i))
        Next
        Return locPolygon

    End Function
    Private Shared Function Distanz2PointsF(ByVal p0 As PointF, ByVal p1 As PointF) As Single
        Dim locDist As Single = 0
        ' Computed in Double and narrowed to Single, because the value serves as a
        ' SortedDictionary key in the scans.
        locDist = System.Math.Sqrt((System.Math.Abs(p0.X - p1.X) ^ 2) + (System.Math.Abs(p0.Y - p1.Y) ^ 2))
        Return locDist

        ' D =  (a^2 + b^2)^0.5
        ' P = PointOrigin
        ' Q = PointIteration
        ' a = (P.X - Q.X)
        ' b = (P.Y - Q.Y)

    End Function
    Private Function TestIntersectLines(ByVal P0 As PointF, ByVal P1 As PointF, ByVal P2 As PointF, ByVal P3 As PointF) As Boolean
        ' Segments P0-P1 and P2-P3 sharing an exact endpoint never produce a crossing.
        If (P0.Equals(P2) Or P0.Equals(P3)) Then Return False
        If (P1.Equals(P2) Or P1.Equals(P3)) Then Return False

        Dim dx1 As Single = P1.X - P0.X
        Dim dy1 As Single = P1.Y - P0.Y
        Dim dx2 As Single = P3.X - P2.X
        Dim dy2 As Single = P3.Y - P2.Y
        '//check denominator for colinearity
        If (dx2 * dy1 - dy2 * dx1 = 0) Then
            Return False
        End If

        ' r is the position along P2-P3 and s the position along P0-P1, and both must lie in 0..1.
        ' For example, P0(0,0), P1(2,0), P2(1,-1), P3(1,1) give denominator -4, r = 0.5 and s =
        ' 0.5, so the crossing is (1,0).
        Dim r As Single = (dx1 * (P2.Y - P0.Y) + dy1 * (P0.X - P2.X)) / (dx2 * dy1 - dy2 * dx1)
        Dim s As Single = (dx2 * (P0.Y - P2.Y) + dy2 * (P2.X - P0.X)) / (dy2 * dx1 - dx2 * dy1)
        TestIntersectLines = r >= 0 And r <= 1 And s >= 0 And s <= 1
        If (TestIntersectLines = True) Then
            ' The crossing is written only on success. When it fails, the function falls through
            ' and returns the False already assigned.
            Me.m_IntersectPointF.X = P0.X + s * dx1
            Me.m_IntersectPointF.Y = P0.Y + s * dy1
            Return True
        End If

    End Function
    Private ReadOnly Property FaceSlabListe As List(Of cItem)
        Get
            Return m_FaceSlabListe
        End Get
    End Property
    Private ReadOnly Property BaseSlabListe As List(Of cItem)
        Get
            Return m_BaseSlabListe
        End Get
    End Property
    Private ReadOnly Property FinalListe As List(Of cItem)
        Get
            Return m_FinalListe
        End Get
    End Property
    Private Shared Function IsPointOnOuterPath(ByVal Pu As PointF, ByVal path As GraphicsPath) As Boolean

        Using locPen As New Pen(Color.Transparent, 1)
            ' Hit-tests the point against the outline as if drawn with a 1-unit pen, so points on
            ' an edge count even when the inside test rejects them.
            Return path.IsOutlineVisible(Pu, locPen)
        End Using

    End Function
    Private Shared Function IsNextPointOnThisPathValide(ByVal P0 As PointF, ByVal P1 As PointF, ByVal Poly As cPolygon) As Boolean
        Dim MidPointF As PointF = New PointF((P0.X + P1.X) / 2, (P0.Y + P1.Y) / 2)
        ' Tests only the midpoint, so a path that leaves and re-enters the polygon between P0 and
        ' P1 is not detected.
        Return Poly.IsPointInsidePolygon(MidPointF.X, MidPointF.Y)
    End Function
    Private Shared Function locGraphicsPath(Punkte As List(Of PointF)) As GraphicsPath
        ' The caller owns the returned path and disposes it, as both scans do.
        Dim locPoints(Punkte.Count - 1) As PointF
        Dim locGPath As New GraphicsPath
        For i As Integer = 0 To Punkte.Count - 1
            locPoints(i) = Punkte.Item(i)
        Next
        locGPath.StartFigure()
        locGPath.AddPolygon(locPoints)
        locGPath.CloseFigure()
        Return locGPath
    End Function
    Private disposedValue As Boolean = False ' Dient zur Erkennung redundanter Aufrufe
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only records that Dispose ran. The scans already dispose their own cPolygon and
        ' GraphicsPath.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub
    Private Sub SetPolygonIntersection(ByVal liste1 As List(Of cItem), ByVal liste2 As List(Of cItem))
        ' The flag turns True if any entry of either list is inside and stays False otherwise,
        ' even when MergeListen copied a whole list.
        For Each item As cItem In liste1
            If item.IsInPoly = True Then
                Me._isPolygonIntersection = True
                Exit Sub
            End If
        Next
        For Each item As cItem In liste2
            If item.IsInPoly = True Then
                Me._isPolygonIntersection = True
                Exit Sub
            End If
        Next
    End Sub

#End Region
#Region " IDisposable Support"
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
