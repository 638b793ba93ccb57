' Draws a row of shear reinforcement bars in plan view as one composite picture. The constructor
' rebuilds the shared bufferBar through CreateBar only when the diameter changes, clones it for
' each bar, then moves each clone by offset, name variant, mirroring and the running sum of dX.
' CreateBar has CreateConturPoints trace a closed outline of the bent bar, with CreateCurve
' filling the arcs. It turns the outline's X range into ShearReinforcementPlan pieces, split where
' the stainless flag changes. The contur and materialChanged fields carry results from
' CreateConturPoints to CreateBar, so CreateConturPoints must run first.
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports SellaVia.Math


<Obsolete("ShearReinforcementPlanFactory verwenden")>
Public Class ShearReinforcementsPlan
    Inherits ShearReinforcementsPlanBase
    ''' <summary>
    ''' Outline of the bar being built; CreateConturPoints replaces it on each call.
    ''' </summary>
    Dim contur As List(Of MaterialVector2D)
    ''' <summary>
    ''' Set when any part of the current bar differs in steel type; CreateConturPoints clears it.
    ''' </summary>
    Private materialChanged As Boolean = False
    ''' <summary>
    ''' Template for the current diameter; the constructor moves only its clones, never this
    ''' template.
    ''' </summary>
    Private bufferBar As vp_PartPicture = Nothing


    Public Sub New(shearReinforcements As IShearReinforcementList, poly As IPolystyrolFoam, viewPort As vp_Viewport)
        Me.Viewport = viewPort
        ' Running X position, the sum of dX over all bars so far.
        Dim myOffset As Double = 0

        bufferBar = New vp_PartPicture(viewPort)
        For i = 0 To shearReinforcements.Count - 1
            Dim shearReinforcement As IShearReinforcement = shearReinforcements(i)

            ' Rebuilds the template when the buffer is empty or the diameter differs from the
            ' previous bar's by more than 0.0001; OrElse skips the i - 1 read whenever the buffer
            ' is empty.
            If bufferBar.Collection.Count() = 0 OrElse Math.Abs(shearReinforcements(i - 1).Diameter - shearReinforcements(i).Diameter) > 0.0001 Then CreateBar(shearReinforcement)

            Dim part As vp_PartPicture = bufferBar.Clone

            MyBase.Add(part)


            part.Reset()
            part.Move(0, shearReinforcement.OffsetX)


            ' Matches names such as HIT-QS-12-HP-90-B: a diameter of one or two digits, HP or SP,
            ' an angle of two or three digits, and one uppercase variant letter.
            Dim pattern As String = "^HIT-QS-(?<diameter>\d{1,2})-(?<JointWidth>HP|SP)-(?<angle>\d{2,3})-(?<variante>\p{Lu})"
            Dim regex As New System.Text.RegularExpressions.Regex(pattern)
            Dim m As System.Text.RegularExpressions.Match = regex.Match(shearReinforcement.Name)
            Dim variante As String = m.Groups("variante").Value.ToString
            Dim JointWidth As String = m.Groups("JointWidth").Value.ToString

            If variante.Equals("B") Or variante.Equals("E") Or variante.Equals("F") Then
                ' HP gives 80, anything else 120. Example: height 300, OffsetX -50, HP: dTop = 300
                ' - (50 + 40) = 210, so dz = 155 - 210 = -55.
                Dim dUp As Integer = IIf(JointWidth.Equals("HP"), 80, 120)
                Dim dTop As Double = part.Bounds.Height - (Math.Abs(shearReinforcement.OffsetX) + dUp / 2)
                Dim dz = 155 - dTop
                part.Move(0, dz)
            End If

            'Wenn Abhängig von Variante in die falsche Richtung gezeichnet wird
            If shearReinforcement.Mirrored AndAlso Not (variante.Equals("B") Or variante.Equals("E") Or variante.Equals("F")) AndAlso (shearReinforcement.Name.Contains("HP") Or shearReinforcement.Name.Contains("SP")) Then
                ' Example: OffsetX 30 and height 200 move the part by -2 * 30 - 200 = -260 in Y.
                part.Move(0, -2 * shearReinforcement.OffsetX - part.Bounds.Height)
            End If


            myOffset += shearReinforcement.dX
            ' Bars with dX 100 and then 150 land at X 100 and 250; the first bar is also shifted
            ' by its own dX.
            part.Move(myOffset, 0)
        Next
    End Sub
    Private Sub CreateBar(shearReinforcement As IShearReinforcement)
        Dim part As vp_PartPicture = bufferBar

        part.Collection.Clear()

        CreateConturPoints(shearReinforcement)

        Dim minX As Double
        Dim maxX As Double
        Dim minY As Double
        Dim maxY As Double

        ' Y is flipped before the bounds are taken, so minY and maxY describe the mirrored shape.
        If shearReinforcement.Mirrored Then
            For i = 0 To contur.Count - 1
                contur(i).Vector.Y *= -1
            Next
        End If

        If contur.Count <> 0 Then
            minX = contur(0).Vector.X
            maxX = contur(0).Vector.X
            minY = contur(0).Vector.Y
            maxY = contur(0).Vector.Y

            For i = 0 To contur.Count - 1
                minX = Math.Min(minX, contur(i).Vector.X)
                maxX = Math.Max(maxX, contur(i).Vector.X)

                minY = Math.Min(minY, contur(i).Vector.Y)
                maxY = Math.Max(maxY, contur(i).Vector.Y)
            Next

            Dim v As ShearReinforcementPlan

            ' Keeps a point only if the vertical segment from it up to yTop, 100 above the highest
            ' point, crosses no edge except the two meeting at that point; hits within 0.0001 of
            ' the point itself do not count.
            If Me.materialChanged Then
                Dim conturOnlyBottom As List(Of MaterialVector2D) = New List(Of MaterialVector2D)

                Dim yTop As Double = maxY + 100

                For i = 0 To contur.Count - 1
                    Dim top = New PointD(contur(i).Vector.X, yTop)
                    Dim bottom = New PointD(contur(i).Vector.X, contur(i).Vector.Y)

                    Dim minP As PointD = Nothing

                    For j = 0 To contur.Count - 1
                        Dim j1 As Integer = (j + 1) Mod contur.Count

                        If j <> i And j1 <> i Then
                            minP = SellaVia.Math.Geo.CutLines(contur(j).Vector.X, contur(j).Vector.Y, contur(j1).Vector.X, contur(j1).Vector.Y, top.X, top.Y, bottom.X, bottom.Y, True, True)

                            If minP IsNot Nothing Then
                                If SellaVia.Math.Geo.Distance(minP, bottom) < 0.0001 Then
                                    minP = Nothing
                                Else
                                    ' The first real crossing is enough to drop point i.
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                    If minP Is Nothing Then
                        conturOnlyBottom.Add(contur(i))
                    End If
                Next

                ' Sorting by X alone (see CompareTo) orders the kept points left to right.
                conturOnlyBottom.Sort()

                Dim startIndex As Integer = -1, endIndex As Integer = -1
                Dim ssStart As Boolean

                ' Splits the points into runs of equal stainless flag. Example: flags F, F, T, T
                ' at X 0, 10, 20, 30 give a piece from 0 to 20 flagged F, then a piece from 20 to
                ' 30 flagged T.
                For i = 0 To conturOnlyBottom.Count - 1
                    If startIndex < 0 Then
                        startIndex = i
                        ssStart = conturOnlyBottom(i).IsStainlessSteel
                    ElseIf ssStart <> conturOnlyBottom(i).IsStainlessSteel Then
                        endIndex = i

                        ' A piece ends at the X of the next run's first point, so neighbouring
                        ' pieces share a boundary; it takes the flag of its run's last point.
                        v = New ShearReinforcementPlan(MyBase.Viewport, shearReinforcement.Diameter, conturOnlyBottom(startIndex).Vector.X, conturOnlyBottom(endIndex).Vector.X, conturOnlyBottom(endIndex - 1).IsStainlessSteel)
                        part.Add(v)

                        ssStart = conturOnlyBottom(i).IsStainlessSteel
                        startIndex = i
                    End If
                Next

                endIndex = conturOnlyBottom.Count - 1

                v = New ShearReinforcementPlan(MyBase.Viewport, shearReinforcement.Diameter, conturOnlyBottom(startIndex).Vector.X, conturOnlyBottom(endIndex).Vector.X, conturOnlyBottom(endIndex).IsStainlessSteel)
                part.Add(v)
            Else
                ' With no material change, one piece spans the whole X range with the first part's
                ' material.
                v = New ShearReinforcementPlan(MyBase.Viewport, shearReinforcement.Diameter, minX, maxX, shearReinforcement.Part(0).IsStainlessSteel)
                part.Add(v)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forward pass along the parts on one side of the axis, then an end cap across the full
    ''' diameter, then a reverse pass on the other side; materialChanged is set when a forward
    ''' part's flag differs from the previous one.
    ''' </summary>
    Private Sub CreateConturPoints(shearReinforcement As IShearReinforcement)
        contur = New List(Of MaterialVector2D)
        materialChanged = False

        Dim r As Double = shearReinforcement.Diameter / 2
        Dim v0 As New Vector2D(shearReinforcement.StartX, shearReinforcement.StartY)
        Dim v1, v2, vOffset As Vector2D
        Dim isSSTeil = shearReinforcement.Part(0).IsStainlessSteel

        For p As Integer = 0 To shearReinforcement.Part.Count - 1
            If TypeOf shearReinforcement.Part(p) Is IShearReinforcementPartLength Then
                Dim myLength = CType(shearReinforcement.Part(p), IShearReinforcementPartLength)
                v1 = New Vector2D(0, 0)
                v2 = New Vector2D(myLength.Length, 0)

                ' Rotation is in degrees, as the 180 added on the return pass and CreateCurve's
                ' degree math show.
                v2.Rotate(myLength.Rotation)

                v1 += v0
                v2 += v0

                ' Only the first segment is shifted by r along its normal; later segments start
                ' from v0, which already carries the shift.
                If contur.Count = 0 Then
                    vOffset = (v2 - v1).Normal
                    vOffset = vOffset * r
                    v1 += vOffset
                    v2 += vOffset
                End If

                v0 = v2

                ' The start point is added once; after that each segment adds only its end point.
                If contur.Count = 0 Then contur.Add(New MaterialVector2D(v1, shearReinforcement.Part(p).IsStainlessSteel))

                contur.Add(New MaterialVector2D(v2, shearReinforcement.Part(p).IsStainlessSteel))

                If isSSTeil <> shearReinforcement.Part(p).IsStainlessSteel Then
                    materialChanged = True
                    isSSTeil = shearReinforcement.Part(p).IsStainlessSteel
                End If
            ElseIf TypeOf shearReinforcement.Part(p) Is IShearReinforcementPartArc Then
                Dim arc = CType(shearReinforcement.Part(p), IShearReinforcementPartArc)
                Dim arcRadius = arc.Radius

                If arc.ArcStart <= arc.ArcEnd Then
                    arcRadius += r
                Else
                    arcRadius -= r
                End If

                ' One step per 9 degrees of sweep: 90 degrees gives 10 points, and 100 degrees
                ' gives 100 / 9 rounded to 11.
                Dim nRad As Integer = Math.Ceiling(Math.Abs(arc.ArcEnd - arc.ArcStart)) / 9

                ' CreateCurve takes its radius from the last outline point's distance to the
                ' centre.
                CreateCurve(contur, shearReinforcement.Part(p).IsStainlessSteel, arc.Mx, arc.My, arc.ArcEnd - arc.ArcStart, nRad)

                v0 = contur(contur.Count - 1).Vector

                If isSSTeil <> shearReinforcement.Part(p).IsStainlessSteel Then
                    materialChanged = True
                    isSSTeil = shearReinforcement.Part(p).IsStainlessSteel
                End If
            End If
        Next

        Dim i1 As Integer = contur.Count - 1

        ' End cap: after a straight part, the end is pushed -2r along the segment normal to the
        ' far side; after an arc, the point at ArcEnd gets r applied with the opposite sign to the
        ' forward pass.
        If TypeOf shearReinforcement.Part(shearReinforcement.Part.Count - 1) Is IShearReinforcementPartLength Then
            v1 = New Vector2D(contur(i1 - 1).Vector.X, contur(i1 - 1).Vector.Y)
            v2 = New Vector2D(contur(i1).Vector.X, contur(i1).Vector.Y)

            vOffset = (v2 - v1).Normal
            vOffset = vOffset * (-r * 2)
            v0 = v2 + vOffset
        ElseIf TypeOf shearReinforcement.Part(shearReinforcement.Part.Count - 1) Is IShearReinforcementPartArc Then
            Dim arc = CType(shearReinforcement.Part(shearReinforcement.Part.Count - 1), IShearReinforcementPartArc)
            Dim arcRadius = arc.Radius

            If arc.ArcStart <= arc.ArcEnd Then
                arcRadius -= r
            Else
                arcRadius += r
            End If

            v1 = New Vector2D(arcRadius, 0)
            v1.Rotate(arc.ArcEnd)
            v1 += New Vector2D(arc.Mx, arc.My)

            v0 = v1
        End If
        contur.Add(New MaterialVector2D(v0, contur(contur.Count - 1).IsStainlessSteel))

        ' Reverse order: straight parts run at Rotation + 180, and arcs swap start and end, which
        ' negates the sweep.
        For p As Integer = shearReinforcement.Part.Count - 1 To 0 Step -1
            If TypeOf shearReinforcement.Part(p) Is IShearReinforcementPartLength Then
                Dim myLength = CType(shearReinforcement.Part(p), IShearReinforcementPartLength)
                v1 = New Vector2D(0, 0)
                v2 = New Vector2D(myLength.Length, 0)

                v2.Rotate(myLength.Rotation + 180)

                v1 += v0
                v2 += v0

                v0 = v2

                contur.Add(New MaterialVector2D(v2, shearReinforcement.Part(p).IsStainlessSteel))
            ElseIf TypeOf shearReinforcement.Part(p) Is IShearReinforcementPartArc Then
                Dim arc = CType(shearReinforcement.Part(p), IShearReinforcementPartArc)
                Dim arcRadius = arc.Radius

                Dim arcStart = arc.ArcEnd
                Dim arcEnd = arc.ArcStart

                If arcStart <= arcEnd Then
                    arcRadius += r
                Else
                    arcRadius -= r
                End If

                Dim nRad As Integer = Math.Ceiling(Math.Abs(arcEnd - arcStart)) / 9

                CreateCurve(contur, shearReinforcement.Part(p).IsStainlessSteel, arc.Mx, arc.My, arcEnd - arcStart, nRad)

                v0 = contur(contur.Count - 1).Vector
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends nRad points on the circle around (x, y) through the list's last point, stepping Alfa
    ''' / nRad degrees. Example: centre (0, 0), last point (10, 0), Alfa 90, nRad 10 add a point
    ''' every 9 degrees, ending at (0, 10), without repeating the start point.
    ''' </summary>
    Private Sub CreateCurve(vectorList As List(Of MaterialVector2D), IsStainlessSteel As Boolean, x As Double, y As Double, Alfa As Double, nRad As Integer)
        Dim r As Double = SellaVia.Math.Geo.Distance(x, y, vectorList(vectorList.Count - 1).Vector.X, vectorList(vectorList.Count - 1).Vector.Y)
        Dim phi As Double = Math.Atan2(vectorList(vectorList.Count - 1).Vector.Y - y, vectorList(vectorList.Count - 1).Vector.X - x) * 180 / Math.PI
        ' Atan2 gives -180 to 180; this maps the angle into 0 to 360.
        If phi < 0 Then phi += 360

        Dim dDeg = Alfa / nRad

        For i = 1 To nRad
            Dim p As New Vector2D(r, 0)
            p.Rotate(phi + i * dDeg)
            p += New Vector2D(x, y)
            vectorList.Add(New MaterialVector2D(p, IsStainlessSteel))
        Next
    End Sub

    Private Class MaterialVector2D
        Implements IComparable(Of MaterialVector2D)
        Public Sub New(vector As Vector2D, isStainlessSteel As Boolean)
            m_Vector = vector
            m_IsStainlessSteel = isStainlessSteel
        End Sub

        Public Sub New(x As Double, y As Double, isStainlessSteel As Boolean)
            m_Vector = New Vector2D(x, y)
            m_IsStainlessSteel = isStainlessSteel
        End Sub

        Private m_IsStainlessSteel As Boolean = False

        Public ReadOnly Property IsStainlessSteel As Boolean
            Get
                Return m_IsStainlessSteel
            End Get
        End Property

        Private m_Vector As Vector2D

        Public Property Vector As Vector2D
            Get
                Return m_Vector
            End Get
            Set(ByVal value As Vector2D)
                m_Vector = value
            End Set
        End Property

        ''' <summary>
        ''' Orders by X only, ignoring Y and material, for the sort in CreateBar.
        ''' </summary>
        Public Function CompareTo(other As MaterialVector2D) As Integer Implements IComparable(Of MaterialVector2D).CompareTo
            Return Vector.X.CompareTo(other.Vector.X)
        End Function
    End Class
End Class
