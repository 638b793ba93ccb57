' Draws the plan view of a list of shear reinforcement bars into the collection held by the base
' plan. Init picks one of two layouts. When any bar name contains "-HT", one unmirrored bar and at
' most one mirrored bar are drawn as ShearReinforcement pieces split by material and placed around
' the middle of the foam length. Otherwise every bar becomes a clone of a picture built by
' CreateBar and is stepped along X by its dX. CreateBar gets the bar outline from
' CreateConturPoints, which walks the parts forward on one side and back on the other, using
' CreateCurve for arcs. It then keeps only the outline points seen from above and uses them to cut
' the bar into per-material plan pieces.
Imports SellaVia.Common
Imports SellaVia.Math
Imports SellaVia.ViewGraphic
Imports HIT.Contract

Public NotInheritable Class ShearReinforcementPlanHit2
    Inherits ShearReinforcementsPlanBase

    ''' <summary>
    ''' Pairs an outline point with the material of the part that produced it. CompareTo looks only
    ''' at X, so List.Sort orders by X alone, and points with equal X have no defined order among
    ''' themselves.
    ''' </summary>
    Private Class MaterialVector2D
        Implements IComparable(Of MaterialVector2D)

        Private m_IsStainlessSteel As Boolean = False

        Public ReadOnly Property IsStainlessSteel As Boolean
            Get
                Return m_IsStainlessSteel
            End Get
        End Property

        Private m_Vector As Vector2D

        ''' <summary>
        ''' Vector can be replaced, and CreateBar negates its Y in place for mirrored bars.
        ''' </summary>
        Public Property Vector As Vector2D
            Get
                Return m_Vector
            End Get
            Set(value As Vector2D)
                m_Vector = value
            End Set
        End Property

        Public Sub New(vector As Vector2D, isStainlessSteel As Boolean)
            m_Vector = vector
            m_IsStainlessSteel = isStainlessSteel
        End Sub

        Public Sub New(x As Double, y As Double, isStainlessSteel As Boolean)
            m_Vector = New Vector2D(x, y)
            m_IsStainlessSteel = isStainlessSteel
        End Sub

        Public Function CompareTo(other As MaterialVector2D) As Integer Implements IComparable(Of MaterialVector2D).CompareTo
            Return Vector.X.CompareTo(other.Vector.X)
        End Function

    End Class

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(viewPort As vp_Viewport)
        MyBase.New(viewPort)
    End Sub

    ''' <summary>
    ''' A single bar whose name contains "-HT" is enough to switch the whole list to the arc layout;
    ''' otherwise all bars go through the straight layout.
    ''' </summary>
    Public Overrides Sub Init(shearReinforcements As IShearReinforcementList, poly As IPolystyrolFoam)
        MyBase.Init(shearReinforcements, poly)
        If shearReinforcements.Where(Function(n) n.Name.Contains("-HT")).Count > 0 Then
            CreateArcShearReinforcment(shearReinforcements, poly)
        Else
            CreateStraightShearReinforcment(shearReinforcements)
        End If
    End Sub

    Private Sub CreateStraightShearReinforcment(shearReinforcements As IShearReinforcementList)
        'build bars
        Dim translateX As Double
        ' Draw bars
        translateX = 0
        Dim bar As vp_PartPicture = Nothing
        For i = 0 To shearReinforcements.Count - 1
            Dim sbar As IShearReinforcement = shearReinforcements(i)
            ' The OrElse short-circuit keeps shearReinforcements(i - 1) from being read at i = 0,
            ' where bar is still Nothing. A new picture is built only when the diameter differs
            ' from the previous bar's by more than 0.0001; bars of equal diameter reuse the last
            ' picture through Clone.
            If IsNothing(bar) OrElse Math.Abs(shearReinforcements(i - 1).Diameter - shearReinforcements(i).Diameter) > 0.0001 Then
                bar = CreateBar(sbar)
            End If
            Dim clone As vp_PartPicture
            clone = bar.Clone
            MyBase.Add(clone)
            ' Each clone is reset, shifted in Y by the bar's OffsetX, then shifted in X by the
            ' running sum of dX. The first bar therefore already sits at its own dX: with dX of
            ' 100 and 150 the bars land at X = 100 and X = 250.
            clone.Reset()
            clone.Move(0, sbar.OffsetX)
            translateX += sbar.dX
            clone.Move(translateX, 0)
        Next
    End Sub

    Private Sub CreateArcShearReinforcment(shearReinforcements As IShearReinforcementList, poly As IPolystyrolFoam)
        ' Only the first unmirrored bar and, further below, the first mirrored bar in the list are
        ' drawn.
        Dim mirroredYesNo As Boolean = shearReinforcements.Any(Function(bar) bar.Mirrored)
        Dim reinforcement As IShearReinforcement = shearReinforcements.First(Function(bar) bar.Mirrored = False)
        Dim startPart = -1
        Dim endPart = -1
        Dim mat As Boolean
        ' Splits the parts into runs of equal material; a run ends at the part before the first
        ' one whose IsStainlessSteel differs. For example, materials A, A, B, B give runs 0..1 and
        ' 2..3. Each finished run becomes its own ShearReinforcement, shifted by the bar's OffsetX
        ' and OffsetY.
        For i = 0 To reinforcement.Part.Count - 1
            If startPart < 0 Then
                startPart = i
                mat = reinforcement.Part(i).IsStainlessSteel
            ElseIf mat <> reinforcement.Part(i).IsStainlessSteel Then
                endPart = i - 1
                Dim _bar As ShearReinforcement = New ShearReinforcement(reinforcement, Viewport, startPart, endPart)
                MyBase.Add(_bar)
                _bar.Move(reinforcement.OffsetX, reinforcement.OffsetY, 0)
                mat = reinforcement.Part(i).IsStainlessSteel
                startPart = i
            End If
        Next
        ' The loop never closes the final run, so it is built here from startPart to the last
        ' part.
        endPart = reinforcement.Part.Count - 1
        Dim lastBar As ShearReinforcement = New ShearReinforcement(reinforcement, Viewport, startPart, endPart)
        MyBase.Add(lastBar)
        lastBar.Drive(New vp_Point(), 90)
        lastBar.Reset()
        ' Bounds are read after Drive and Reset. With poly.Length 400, a bounds width of 60 and
        ' diameter 10, the last run lands at X = 200 + 25 = 225, and the half-height shift centres
        ' it vertically on zero.
        lastBar.Move(poly.Length / 2 + (lastBar.Bounds.Width - reinforcement.Diameter) / 2, -lastBar.Bounds.Height / 2, 0)
        If mirroredYesNo Then
            ' count marks where the mirrored pieces start in the collection, so only those pieces
            ' are mirrored below.
            Dim count = Me.Collection.Count
            startPart = -1
            endPart = -1
            ' After the first mirrored bar is drawn, mirroredYesNo is cleared and the loop is
            ' left.
            For Each reinforcement In shearReinforcements
                If reinforcement.Mirrored Then
                    For i = 0 To reinforcement.Part.Count - 1
                        If startPart < 0 Then
                            startPart = i
                            mat = reinforcement.Part(i).IsStainlessSteel
                        ElseIf mat <> reinforcement.Part(i).IsStainlessSteel Then
                            endPart = i - 1
                            Dim _bar As ShearReinforcement = New ShearReinforcement(reinforcement, Viewport, startPart, endPart)
                            MyBase.Add(_bar)
                            _bar.Move(reinforcement.OffsetX, reinforcement.OffsetY, 0)
                            mat = reinforcement.Part(i).IsStainlessSteel
                            startPart = i
                        End If
                    Next
                    endPart = reinforcement.Part.Count - 1
                    Dim lastMirroredBar As ShearReinforcement = New ShearReinforcement(reinforcement, Viewport, startPart, endPart)
                    MyBase.Add(lastMirroredBar)
                    ' The mirror point lies at half the height of the last mirrored piece, taken
                    ' before that piece is turned and moved. The mirror is applied to every piece
                    ' added since count, that last piece included.
                    Dim p As vp_Point = New vp_Point(0, lastMirroredBar.Bounds.Height / 2)
                    For j = count To Me.Collection.Count - 1
                        CType(Me.Collection(j), vp_ViewBase).Mirror(p, 0)
                    Next

                    lastMirroredBar.Drive(New vp_Point(), 90)
                    lastMirroredBar.Reset()
                    ' Uses the same half-width term as the unmirrored bar but subtracts it, so
                    ' with the numbers above this piece lands at X = 200 - 25 = 175.
                    lastMirroredBar.Move(poly.Length / 2 - (lastMirroredBar.Bounds.Width - reinforcement.Diameter) / 2, -lastMirroredBar.Bounds.Height / 2, 0)
                    mirroredYesNo = False
                    Exit For
                ElseIf mirroredYesNo = False Then
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Function CreateBar(shearReinforcement As IShearReinforcement) As vp_PartPicture
        Dim bar As vp_PartPicture = New vp_PartPicture(Viewport)
        Dim materialChanged As Boolean = False
        Dim contourPoints As List(Of MaterialVector2D) = CreateConturPoints(shearReinforcement, materialChanged)
        ' The flip happens before the bounds are taken, so minY and maxY already describe the
        ' mirrored outline.
        If shearReinforcement.Mirrored Then
            For i = 0 To contourPoints.Count - 1
                contourPoints(i).Vector.Y *= -1
            Next
        End If

        ' An empty outline yields Nothing instead of a picture.
        If contourPoints.Count = 0 Then
            Return Nothing
        End If

        ' minX and maxX give the piece extent when the material never changes; maxY sets where the
        ' visibility test lines start.
        Dim minX As Double, maxX As Double, minY As Double, maxY As Double
        minX = contourPoints(0).Vector.X : maxX = contourPoints(0).Vector.X : minY = contourPoints(0).Vector.Y : maxY = contourPoints(0).Vector.Y

        For i = 0 To contourPoints.Count - 1
            minX = Math.Min(minX, contourPoints(i).Vector.X)
            maxX = Math.Max(maxX, contourPoints(i).Vector.X)
            minY = Math.Min(minY, contourPoints(i).Vector.Y)
            maxY = Math.Max(maxY, contourPoints(i).Vector.Y)
        Next

        If materialChanged Then
            Dim contourPointList As List(Of MaterialVector2D) = New List(Of MaterialVector2D)
            Dim yMin As Double = maxY + 100
            For j = 0 To contourPoints.Count - 1
                Dim P1 As PointD = New PointD(contourPoints(j).Vector.X, yMin)
                Dim P2 As PointD = New PointD(contourPoints(j).Vector.X, contourPoints(j).Vector.Y)
                Dim P As PointD = Nothing
                ' Edges touching point j are skipped because they meet the test line at j itself.
                ' A crossing more than 0.0001 from j means another edge lies above it, so j is
                ' hidden and dropped; crossings at j are discarded by resetting P. Only points
                ' that end with P still Nothing, those visible from above, enter contourPointList.
                For i = 0 To contourPoints.Count - 1
                    Dim i2 As Integer = (i + 1) Mod contourPoints.Count
                    If Not (i = j) And Not (i2 = j) Then
                        P = SellaVia.Math.Geo.CutLines(contourPoints(i).Vector.X, contourPoints(i).Vector.Y, contourPoints(i2).Vector.X, contourPoints(i2).Vector.Y, P1.X, P1.Y, P2.X, P2.Y, True, True)
                        If Not (P Is Nothing) Then
                            If SellaVia.Math.Geo.Distance(P, P2) >= 0.0001 Then Exit For
                            P = Nothing
                        End If
                    End If
                Next
                If P Is Nothing Then contourPointList.Add(contourPoints(j))
            Next
            contourPointList.Sort()
            Dim startX As Integer = -1
            Dim endX As Integer = -1
            Dim actMatStainless As Boolean = Nothing
            ' Walks the visible points from left to right and cuts a new piece whenever the
            ' material flips. A piece runs from its run's first point to the first point of the
            ' next material, so neighbouring pieces share that X. Each piece takes the material of
            ' the point just before the cut, which is its own run's material. For example,
            ' materials S, S, N, N at X = 0, 50, 80, 120 give a stainless piece from 0 to 80 and a
            ' last piece from 80 to 120.
            For k = 0 To contourPointList.Count - 1
                If startX < 0 Then
                    startX = k
                    actMatStainless = contourPointList(k).IsStainlessSteel
                ElseIf actMatStainless <> contourPointList(k).IsStainlessSteel Then
                    endX = k
                    Dim plan As ShearReinforcementPlan = New ShearReinforcementPlan(Viewport, shearReinforcement.Diameter, contourPointList(startX).Vector.X, contourPointList(endX).Vector.X, contourPointList(endX - 1).IsStainlessSteel)
                    bar.Add(plan)
                    actMatStainless = contourPointList(k).IsStainlessSteel
                    startX = k
                End If
            Next
            endX = contourPointList.Count - 1
            Dim lastPlan As ShearReinforcementPlan = New ShearReinforcementPlan(Viewport, shearReinforcement.Diameter, contourPointList(startX).Vector.X, contourPointList(endX).Vector.X, contourPointList(endX).IsStainlessSteel)
            bar.Add(lastPlan)
        Else
            ' Without a material change, one piece spans minX to maxX with the first part's
            ' material.
            Dim plan As ShearReinforcementPlan = New ShearReinforcementPlan(Viewport, shearReinforcement.Diameter, minX, maxX, shearReinforcement.Part(0).IsStainlessSteel)
            bar.Add(plan)
        End If

        Return bar


    End Function

    ''' <summary>
    ''' Builds a closed outline of the bar as a band of width Diameter. The forward walk traces one
    ''' side, offset by R, then an end cap crosses to the other side, and the backward walk returns
    ''' along the parts in reverse. materialChanged reports whether any part's material differs from
    ''' the one before it in the forward walk. Part(0) is read unconditionally, so the part list
    ''' must not be empty.
    ''' </summary>
    Private Function CreateConturPoints(shearReinforcement As IShearReinforcement, ByRef materialChanged As Boolean) As List(Of MaterialVector2D)
        CreateConturPoints = New List(Of MaterialVector2D)

        materialChanged = False
        Dim R As Double = shearReinforcement.Diameter / 2
        Dim LastP2 As Vector2D = New Vector2D(shearReinforcement.StartX, shearReinforcement.StartY)
        Dim n As Vector2D
        Dim P1 As Vector2D, P2 As Vector2D
        Dim Mat As Boolean = shearReinforcement.Part(0).IsStainlessSteel
        Dim i As Integer
        For i = 0 To shearReinforcement.Part.Count - 1
            If TypeOf (shearReinforcement.Part(i)) Is IShearReinforcementPartLength Then
                Dim PartLength As IShearReinforcementPartLength = shearReinforcement.Part(i)

                P1 = New Vector2D(0, 0)
                P2 = New Vector2D(PartLength.Length, 0)
                P2.Rotate(PartLength.Rotation)
                P1 += LastP2
                P2 += LastP2

                ' Only the first segment is shifted sideways by R along its normal; later segments
                ' start from LastP2, which already carries that shift.
                If CreateConturPoints.Count = 0 Then
                    n = (P2 - P1).Normal
                    n *= (R)
                    P1 += n
                    P2 += n
                End If

                LastP2 = P2

                If CreateConturPoints.Count = 0 Then CreateConturPoints.Add(New MaterialVector2D(P1, shearReinforcement.Part(i).IsStainlessSteel))
                CreateConturPoints.Add(New MaterialVector2D(P2, shearReinforcement.Part(i).IsStainlessSteel))

                If Mat <> shearReinforcement.Part(i).IsStainlessSteel Then
                    materialChanged = True
                    Mat = shearReinforcement.Part(i).IsStainlessSteel
                End If
            ElseIf TypeOf (shearReinforcement.Part(i)) Is IShearReinforcementPartArc Then
                Dim PartArc As IShearReinforcementPartArc = shearReinforcement.Part(i)
                Dim rad As Double = PartArc.Radius
                If PartArc.ArcStart <= PartArc.ArcEnd Then rad += R Else rad -= R

                ' The arc is sampled at about one point every 9 degrees. A sweep of 90 gives 10
                ' steps; a sweep of 100 gives 100 / 9 = 11.1, which the Integer conversion stores
                ' as 11.
                Dim r2 As Integer = Math.Ceiling(Math.Abs(PartArc.ArcEnd - PartArc.ArcStart)) / 9

                ' CreateCurve continues from the last point already in the list, taking its radius
                ' as that point's distance from the centre (Mx, My).
                CreateCurve(CreateConturPoints, shearReinforcement.Part(i).IsStainlessSteel, PartArc.Mx, PartArc.My, PartArc.ArcEnd - PartArc.ArcStart, r2)

                LastP2 = CreateConturPoints.Item(CreateConturPoints.Count - 1).Vector

                If Mat <> shearReinforcement.Part(i).IsStainlessSteel Then
                    materialChanged = True
                    Mat = shearReinforcement.Part(i).IsStainlessSteel
                End If
            End If
        Next
        ' Builds the end cap. For a straight last part, the last point moves by twice R against
        ' the side normal, so with Diameter 12 it crosses 12 to the opposite side. For an arc, the
        ' cap point sits at ArcEnd on the radius shifted by R the opposite way from the forward
        ' walk.
        i = CreateConturPoints.Count - 1
        If TypeOf (shearReinforcement.Part(shearReinforcement.Part.Count - 1)) Is IShearReinforcementPartLength Then
            P1 = New Vector2D(CreateConturPoints.Item(i - 1).Vector.X, CreateConturPoints.Item(i - 1).Vector.Y)
            P2 = New Vector2D(CreateConturPoints.Item(i).Vector.X, CreateConturPoints.Item(i).Vector.Y)
            n = (P2 - P1).Normal
            n *= (-R * 2)
            LastP2 = P2 + n
        ElseIf TypeOf (shearReinforcement.Part(shearReinforcement.Part.Count - 1)) Is IShearReinforcementPartArc Then
            Dim PartArc As IShearReinforcementPartArc = shearReinforcement.Part(shearReinforcement.Part.Count - 1)
            Dim rad As Double = PartArc.Radius
            If PartArc.ArcStart <= PartArc.ArcEnd Then rad -= R Else rad += R
            P1 = New Vector2D(rad, 0)
            P1.Rotate(PartArc.ArcEnd)
            P1 += New Vector2D(PartArc.Mx, PartArc.My)
            LastP2 = P1
        End If

        CreateConturPoints.Add(New MaterialVector2D(LastP2, CreateConturPoints.Item(CreateConturPoints.Count - 1).IsStainlessSteel))
        ' In the backward walk, straight parts are laid in the opposite direction (Rotation + 180)
        ' and arcs sweep from ArcEnd back to ArcStart, so this side follows the bar back to its
        ' start and closes the outline.
        For i = shearReinforcement.Part.Count - 1 To 0 Step -1
            If TypeOf (shearReinforcement.Part(i)) Is IShearReinforcementPartLength Then
                Dim PartLength As IShearReinforcementPartLength = shearReinforcement.Part(i)
                P1 = New Vector2D(0, 0)
                P2 = New Vector2D(PartLength.Length, 0)
                P2.Rotate(PartLength.Rotation + 180)
                P1 += LastP2
                P2 += LastP2
                LastP2 = P2
                CreateConturPoints.Add(New MaterialVector2D(P2, shearReinforcement.Part(i).IsStainlessSteel))
            ElseIf TypeOf (shearReinforcement.Part(i)) Is IShearReinforcementPartArc Then
                Dim PartArc As IShearReinforcementPartArc = shearReinforcement.Part(i)
                Dim rad As Double = PartArc.Radius
                Dim a1 As Double = PartArc.ArcEnd, a2 As Double = PartArc.ArcStart
                If a1 <= a2 Then rad += R Else rad -= R
                Dim r2 As Integer = Math.Ceiling(Math.Abs(a2 - a1)) / 9
                CreateCurve(CreateConturPoints, shearReinforcement.Part(i).IsStainlessSteel, PartArc.Mx, PartArc.My, (a2 - a1), r2)
                LastP2 = CreateConturPoints.Item(CreateConturPoints.Count - 1).Vector
            End If
        Next
        Return CreateConturPoints
    End Function

    ''' <summary>
    ''' Appends nRad points on a circle around (x, y), starting at the angle of the list's last
    ''' point and stepping by Alfa / nRad degrees. The radius is the last point's distance from the
    ''' centre, and the start angle from Atan2 is converted to degrees and moved into 0 to 360.
    ''' Because i starts at 1, the existing last point is not repeated, and nRad = 0 adds nothing.
    ''' With Alfa = 90 and nRad = 10, a point lands every 9 degrees.
    ''' </summary>
    Private Sub CreateCurve(vectorList As List(Of MaterialVector2D), IsStainlessSteel As Boolean, x As Double, y As Double, Alfa As Double, nRad As Integer)
        Dim Rad As Double = SellaVia.Math.Geo.Distance(x, y, vectorList(vectorList.Count - 1).Vector.X, vectorList(vectorList.Count - 1).Vector.Y)
        Dim Ang As Double = Math.Atan2(vectorList(vectorList.Count - 1).Vector.Y - y, vectorList(vectorList.Count - 1).Vector.X - x) * 180 / Math.PI
        If Ang < 0 Then Ang += 360

        Dim dAlfa As Double = Alfa / nRad
        For i = 1 To nRad
            Dim P As Vector2D = New Vector2D(Rad, 0)
            P.Rotate(Ang + i * dAlfa)
            P += New Vector2D(x, y)
            vectorList.Add(New MaterialVector2D(P, IsStainlessSteel))
        Next i
    End Sub

End Class
