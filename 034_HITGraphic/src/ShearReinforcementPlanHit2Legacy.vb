' Builds the plan view of a row of shear reinforcement bars, and plan layouts of tension bars. For
' shear bars, Init walks the list, rebuilds a template picture through CreateBar whenever the
' diameter changes, and places one clone per bar. Each clone is positioned by its vertical offset,
' by corrections that depend on the bar's name, and by a running horizontal sum. CreateBar first
' calls CreateConturPoints, which fills the shared contur list and the materialChanged flag that
' CreateBar then reads, so these must run in that order. The tension bar classes lay out each
' bar's parts left to right and shift whole bars by their plan spacing.
Imports HIT.Math
Imports SellaVia.ViewGraphic
Imports SellaVia.Math
Imports HIT.Contract
Imports SellaVia.Measurement
Imports HIT.Graphic.Sc
Imports HIT.Calculation

Public Class ShearReinforcementPlanHit2Legacy
    Inherits ShearReinforcementsPlanBase

#Region "properties"
    ''' <summary>
    ''' Closed outline of the current bar, each point tagged with its material; rebuilt by
    ''' CreateConturPoints and read immediately afterwards by CreateBar.
    ''' </summary>
    Protected contur As List(Of MaterialVector2D)
    ''' <summary>
    ''' Set by CreateConturPoints when a later part's material differs from the first part's;
    ''' decides whether CreateBar splits the plan into runs of equal material.
    ''' </summary>
    Protected materialChanged As Boolean = False
    ''' <summary>
    ''' Template picture for the current diameter; Init clones it for each bar and regenerates it
    ''' only when the diameter changes.
    ''' </summary>
    Protected bufferBar As vp_PartPicture = Nothing

#End Region


#Region "Constructor"
    Public Sub New()

    End Sub

    Public Sub New(ByVal viewPort As vp_Viewport)
        MyBase.New(viewPort)
    End Sub
#End Region

#Region "ShearReinforcementPlanHit2Legacy"
    Public Overrides Sub Init(ByVal shearReinforcements As IShearReinforcementList,
                              ByVal poly As IPolystyrolFoam)

        MyBase.Init(shearReinforcements, poly)

        Dim movingX As Double = 0
        bufferBar = New vp_PartPicture(Me.Viewport)

        For i = 0 To shearReinforcements.Count - 1

            Dim shearReinforcement As IShearReinforcement = shearReinforcements(i)
            ' OrElse keeps the i - 1 lookup from running at i = 0, because the newly created
            ' template is still empty then. A rebuild happens only when the diameter differs from
            ' the previous entry by more than 0.0001; consecutive entries with equal diameter
            ' share one template whatever their names or Mirrored flags.
            If bufferBar.Collection.Count = 0 OrElse Math.Abs(shearReinforcements(i - 1).Diameter - shearReinforcements(i).Diameter) > 0.0001 Then
                CreateBar(shearReinforcement)
            End If

            Dim bar As vp_PartPicture = CType(bufferBar.Clone, vp_PartPicture)

            MyBase.Add(bar)
            bar.Reset()

            ' OffsetX is applied along Y here; the horizontal position comes later from the
            ' running dX sum.
            bar.Move(0, shearReinforcement.OffsetX)

            ' Splits a name into diameter, joint width (HP or SP), a two- or three-digit angle and
            ' one upper-case variant letter. A name that does not match leaves variant and
            ' jointWidth empty, so the height correction below is skipped for it.
            Dim shearReinforcementNamePattern As String = "^HIT-QS-(?<diameter>\d{1,2})-(?<JointWidth>HP|SP)-(?<angle>\d{2,3})-(?<variante>\p{Lu})"
            Dim shearReinforcementName As New Text.RegularExpressions.Regex(shearReinforcementNamePattern)
            Dim shearReinforcementMatch = shearReinforcementName.Match(shearReinforcement.Name)
            Dim variante = shearReinforcementMatch.Groups("variante").Value.ToString
            Dim jointWidth = shearReinforcementMatch.Groups("JointWidth").Value.ToString
            ' Variants B, E and F are shifted so their sheathing height reaches 155; the two named
            ' E types are excluded here and handled only by the mirroring branch below.
            If (variante.Equals("B") Or variante.Equals("E") Or variante.Equals("F")) AndAlso (shearReinforcement.Name <> "HIT-QS-12-HP-45-E" And shearReinforcement.Name <> "HIT-QS-12-SP-37.5-E") Then


                ' Half of this gap is added to |OffsetX| below: 80 for HP, otherwise 120.
                Dim jointGap As Integer = CInt(IIf(jointWidth.Equals("HP"), 80, 120))
                Dim h As Double
                Dim Hmax As Double
                Dim d As Double

                'Höhe des Beschachtungsmaterials
                h = bar.Bounds.Height - (Math.Abs(shearReinforcement.OffsetX) + jointGap / 2)

                Hmax = 155 'Höhemax

                ' Example: bar height 200, OffsetX -30 and HP give h = 200 - (30 + 40) = 130 and d
                ' = 155 - 130 = 25, so the bar moves by +25 in Y.
                d = Hmax - h

                bar.Move(0, d)

            End If
            ' Mirrored bars move by -2 * OffsetX - height, which reverses the earlier OffsetX move
            ' and then goes a further OffsetX and one bar height. Example: OffsetX 40 and height
            ' 150 give -80 - 150 = -230, leaving the bar at -190 from its reset position. Mirrored
            ' B, E or F bars get this only for the two named E types.
            If shearReinforcement.Mirrored AndAlso Not (variante.Equals("B") Or variante.Equals("E") Or variante.Equals("F")) AndAlso (shearReinforcement.Name.Contains("HP") Or shearReinforcement.Name.Contains("SP")) Then
                bar.Move(0, -2 * shearReinforcement.OffsetX - bar.Bounds.Height)
            ElseIf shearReinforcement.Mirrored = True AndAlso (shearReinforcement.Name.Equals("HIT-QS-12-HP-45-E") Or shearReinforcement.Name.Equals("HIT-QS-12-SP-37.5-E")) Then
                bar.Move(0, -2 * shearReinforcement.OffsetX - bar.Bounds.Height)

            End If


            ' Positions accumulate: dX values 100 then 150 put the first two bars at 100 and 250.
            movingX += shearReinforcement.dX

            bar.Move(movingX, 0)

        Next

    End Sub

#End Region


    ''' <summary>
    ''' Regenerates the template from the bar's outline. With one material it adds a single plan row
    ''' spanning the outline's X range. With mixed materials it keeps only the outline points that
    ''' have no outline above them and adds one row per run of equal material along X. An empty
    ''' outline leaves the template empty.
    ''' </summary>
    Protected Sub CreateBar(ByVal shearReinforcement As IShearReinforcement)
        bufferBar.Collection.Clear()

        CreateConturPoints(shearReinforcement)

        ' Y is flipped before the extents and the visibility test, so the test still looks toward
        ' +Y on the flipped shape.
        If shearReinforcement.Mirrored Then
            For i = 0 To contur.Count - 1
                contur.Item(i).Vector.Y *= -1
            Next
        End If

        If contur.Count <> 0 Then

            Dim minX As Double = contur(0).Vector.X
            Dim maxX As Double = contur(0).Vector.X

            Dim minY As Double = contur(0).Vector.Y
            Dim maxY As Double = contur(0).Vector.Y

            For i = 0 To contur.Count - 1
                minX = Math.Min(minX, contur(i).Vector.X)
                maxX = Math.Max(maxX, contur(i).Vector.X)

                minY = Math.Min(minY, contur(i).Vector.Y)
                maxY = Math.Max(maxY, contur(i).Vector.Y)
            Next

            If materialChanged Then

                Dim listPoint As New List(Of MaterialVector2D)

                ' The test ray runs from each point up to 100 above the highest outline point, so
                ' it reaches past the whole outline.
                Dim maxYT = maxY + 100

                For i = 0 To contur.Count - 1
                    Dim PointT As New PointD(contur(i).Vector.X, maxYT)
                    Dim PointS As New PointD(contur(i).Vector.X, contur(i).Vector.Y)
                    Dim cutPoint As PointD = Nothing


                    ' A point is dropped when an outline edge crosses its ray at a distance of
                    ' 0.0001 or more from the point. Crossings at the point itself are cleared and
                    ' the search continues, so only points with nothing of the outline above them
                    ' are kept.
                    For k = 0 To contur.Count - 1
                        Dim second As Integer = (k + 1) Mod contur.Count
                        ' Edges that start or end at point i are skipped; the modulo closes the
                        ' outline from the last point back to the first.
                        If k = i Or second = i Then Continue For
                        cutPoint = SellaVia.Math.Geo.CutLines(contur(k).Vector.X, contur(k).Vector.Y, contur(second).Vector.X, contur(second).Vector.Y, PointT.X, PointT.Y, PointS.X, PointS.Y, True, True)
                        If cutPoint IsNot Nothing Then
                            If Not SellaVia.Math.Geo.Distance(cutPoint, PointS) < 0.0001 Then Exit For
                            cutPoint = Nothing
                        End If
                    Next

                    If cutPoint Is Nothing Then
                        listPoint.Add(contur(i))
                    End If

                Next

                ' Sorting compares X only (see CompareTo), so points with equal X have no defined
                ' order.
                listPoint.Sort()

                Dim firstIndex As Integer = -1
                Dim lastIndex As Integer = -1
                Dim currentMaterial As Boolean

                ' Each material change closes a row from the run's first X to the first X of the
                ' new material, using the material of the point just before the change, so
                ' consecutive rows meet without a gap. Example: sorted materials plain, plain,
                ' steel, steel give a plain row from X0 to X2 here and, after the loop, a steel
                ' row from X2 to X3.
                For i = 0 To listPoint.Count - 1
                    If firstIndex < 0 Then
                        firstIndex = i
                        currentMaterial = listPoint(i).IsStainlessSteel
                    Else
                        If listPoint(i).IsStainlessSteel <> currentMaterial Then
                            lastIndex = i

                            Dim planRow As New ShearReinforcementPlan(Me.Viewport,
                                                                       shearReinforcement.Diameter,
                                                                       listPoint(firstIndex).Vector.X,
                                                                       listPoint(lastIndex).Vector.X,
                                                                       listPoint(lastIndex - 1).IsStainlessSteel)
                            Me.bufferBar.Add(planRow)

                            currentMaterial = listPoint(i).IsStainlessSteel
                            firstIndex = i

                        End If
                    End If
                Next

                ' The last run ends at the largest X and takes the material of the last point.
                lastIndex = listPoint.Count - 1

                Dim planRowy As New ShearReinforcementPlan(Me.Viewport,
                                                         shearReinforcement.Diameter,
                                                         listPoint(firstIndex).Vector.X,
                                                         listPoint(lastIndex).Vector.X,
                                                         listPoint(lastIndex).IsStainlessSteel)
                Me.bufferBar.Add(planRowy)


            Else

                ' Without a material change the row covers the full X extent and takes the first
                ' part's material.
                Dim planRow As New ShearReinforcementPlan(Me.Viewport,
                                                           shearReinforcement.Diameter,
                                                           minX,
                                                           maxX,
                                                            shearReinforcement.Part(0).IsStainlessSteel)
                Me.bufferBar.Add(planRow)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Traces the bar as a closed outline one diameter wide. It follows the parts forward on a path
    ''' offset by r from the centreline, crosses over at the end, and walks the parts backward on
    ''' the other side. Each point carries the material of the part that produced it, and
    ''' materialChanged records whether the material switches during the forward pass.
    ''' </summary>
    Protected Sub CreateConturPoints(ByVal shearReinforcement As IShearReinforcement)

        contur = New List(Of MaterialVector2D)
        materialChanged = False
        Dim r As Double = shearReinforcement.Diameter / 2


        ' The cursor starts at the bar's start point and is moved to the end of each traced piece.
        Dim tmpVector As New Vector2D(shearReinforcement.StartX, shearReinforcement.StartY)

        If shearReinforcement IsNot Nothing AndAlso
           shearReinforcement.Part IsNot Nothing AndAlso
           shearReinforcement.Part.Count <> 0 Then
            Dim shortVector As Vector2D
            Dim vectorBuffer As Vector2D
            Dim vectorNormal As Vector2D

            Dim lastMaterial As Boolean = shearReinforcement.Part(0).IsStainlessSteel

            For i = 0 To shearReinforcement.Part.Count - 1

                If TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartLength Then
                    Dim tnP As IShearReinforcementPartLength
                    tnP = CType(shearReinforcement.Part(i), IShearReinforcementPartLength)
                    shortVector = New Vector2D(0, 0)
                    vectorBuffer = New Vector2D(tnP.Length, 0)
                    vectorBuffer.Rotate(tnP.Rotation)
                    shortVector += tmpVector
                    vectorBuffer += tmpVector
                    ' Only the first traced piece is shifted by r along its normal; later parts
                    ' start from the shifted end and therefore stay offset.
                    If contur.Count = 0 Then
                        vectorNormal = (vectorBuffer - shortVector).Normal
                        vectorNormal *= r
                        shortVector += vectorNormal
                        vectorBuffer += vectorNormal
                    End If
                    tmpVector = vectorBuffer
                    If contur.Count = 0 Then
                        contur.Add(New MaterialVector2D(shortVector, shearReinforcement.Part(i).IsStainlessSteel))
                    End If
                    contur.Add(New MaterialVector2D(vectorBuffer, shearReinforcement.Part(i).IsStainlessSteel))
                    If Not lastMaterial = shearReinforcement.Part(i).IsStainlessSteel Then
                        materialChanged = True
                        lastMaterial = shearReinforcement.Part(i).IsStainlessSteel
                    End If

                ElseIf TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartArc Then
                    Dim tnP As IShearReinforcementPartArc
                    tnP = CType(shearReinforcement.Part(i), IShearReinforcementPartArc)
                    Dim rad As Double = tnP.Radius
                    If tnP.ArcStart <= tnP.ArcEnd Then
                        rad += r
                    Else
                        rad -= r
                    End If
                    ' The sweep in degrees is rounded up, divided by 9 and rounded to an integer:
                    ' 90 degrees gives 10 points and 40 gives 4. Sweeps of 4 degrees or less give
                    ' 0, and CreateCurve then adds nothing.
                    Dim Steps As Integer = CInt(Math.Ceiling(Math.Abs(tnP.ArcEnd - tnP.ArcStart)) / 9)
                    ' The curve starts from the current last outline point, so its radius is that
                    ' point's distance to the arc centre.
                    CreateCurve(contur, shearReinforcement.Part(i).IsStainlessSteel, tnP.Mx, tnP.My, tnP.ArcEnd - tnP.ArcStart, Steps)
                    tmpVector = contur(contur.Count - 1).Vector
                    If Not lastMaterial = shearReinforcement.Part(i).IsStainlessSteel Then
                        materialChanged = True
                        lastMaterial = shearReinforcement.Part(i).IsStainlessSteel
                    End If
                End If
            Next
            Dim last As Integer = contur.Count - 1
            ' This is the crossing point to the return side. After a straight end it steps 2r, one
            ' full diameter, against the last segment's normal; for example, r = 6 gives a step of
            ' 12. After an arc end it sits at Radius minus r from the centre at the end angle, or
            ' at Radius plus r when ArcStart exceeds ArcEnd.
            If TypeOf shearReinforcement.Part(shearReinforcement.Part.Count - 1) Is IShearReinforcementPartLength Then
                shortVector = New Vector2D(contur(last - 1).Vector.X, contur(last - 1).Vector.Y)
                vectorBuffer = New Vector2D(contur(last).Vector.X, contur(last).Vector.Y)
                vectorNormal = (vectorBuffer - shortVector).Normal
                vectorNormal *= (-r * 2)
                tmpVector = vectorBuffer + vectorNormal
            ElseIf TypeOf shearReinforcement.Part(shearReinforcement.Part.Count - 1) Is IShearReinforcementPartArc Then
                Dim tnP As IShearReinforcementPartArc = CType(shearReinforcement.Part(shearReinforcement.Part.Count - 1), IShearReinforcementPartArc)
                Dim rad As Double = tnP.Radius
                If tnP.ArcStart <= tnP.ArcEnd Then
                    rad -= r
                Else
                    rad += r
                End If
                shortVector = New Vector2D(rad, 0)
                shortVector.Rotate(tnP.ArcEnd)
                shortVector += New Vector2D(tnP.Mx, tnP.My)
                tmpVector = shortVector
            End If
            ' The crossing point takes the material of the last forward point.
            contur.Add(New MaterialVector2D(tmpVector, contur(contur.Count - 1).IsStainlessSteel))
            ' Hin und wieder zurück laufen
            For i = shearReinforcement.Part.Count - 1 To 0 Step -1
                If TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartLength Then
                    Dim tnP As IShearReinforcementPartLength
                    tnP = CType(shearReinforcement.Part(i), IShearReinforcementPartLength)
                    shortVector = New Vector2D(0, 0)
                    vectorBuffer = New Vector2D(tnP.Length, 0)
                    ' Adding 180 to the rotation reverses each straight piece, so the return side
                    ' retraces the same lengths toward the start.
                    vectorBuffer.Rotate(tnP.Rotation + 180)
                    shortVector += tmpVector
                    vectorBuffer += tmpVector
                    tmpVector = vectorBuffer
                    contur.Add(New MaterialVector2D(vectorBuffer, shearReinforcement.Part(i).IsStainlessSteel))
                ElseIf TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartArc Then
                    Dim tnP As IShearReinforcementPartArc
                    tnP = CType(shearReinforcement.Part(i), IShearReinforcementPartArc)
                    Dim Rad As Double = tnP.Radius
                    Dim arcEnd As Double = tnP.ArcEnd
                    Dim arcStart As Double = tnP.ArcStart
                    If arcEnd <= arcStart Then
                        Rad += r
                    Else
                        Rad -= r
                    End If
                    Dim Steps As Integer = CInt(Math.Ceiling(Math.Abs(arcStart - arcEnd)) / 9)
                    ' The negated sweep runs the arc back the other way around the same centre,
                    ' starting from the current point.
                    CreateCurve(contur, shearReinforcement.Part(i).IsStainlessSteel, tnP.Mx, tnP.My, arcStart - arcEnd, Steps)
                    tmpVector = contur(contur.Count - 1).Vector
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends nRad points on the circle around (x, y) that passes through the list's last point.
    ''' The points start one step past that point and end Alfa degrees further on, so the start is
    ''' not repeated. Example: Alfa 90 and nRad 10 add 10 points 9 degrees apart. The Atan2 start
    ''' angle is converted to degrees in the range 0 to 360. With nRad 0 the loop adds no points.
    ''' </summary>
    Protected Sub CreateCurve(ByVal vectorList As List(Of MaterialVector2D), ByVal IsStainlessSteel As Boolean, ByVal x As Double, ByVal y As Double, ByVal Alfa As Double, ByVal nRad As Integer)
        Dim r1 As Double = SellaVia.Math.Geo.Distance(x, y, vectorList(vectorList.Count - 1).Vector.X, vectorList(vectorList.Count - 1).Vector.Y)
        Dim WinkelStartVectorRad As Double = Math.Atan2(vectorList(vectorList.Count - 1).Vector.Y - y, vectorList(vectorList.Count - 1).Vector.X - x)
        Dim WinkelStartVectorgrad As Double = WinkelStartVectorRad * 180 / Math.PI
        If WinkelStartVectorgrad < 0 Then WinkelStartVectorgrad += 360
        Dim deltaAngel As Double = Alfa / nRad
        For i As Integer = 1 To nRad
            Dim v As New Vector2D(r1, 0)
            v.Rotate(WinkelStartVectorgrad + i * deltaAngel)
            v += New Vector2D(x, y) 'Mittelpunkt verschieben
            vectorList.Add(New MaterialVector2D(v, IsStainlessSteel))
        Next
    End Sub

    ''' <summary>
    ''' Outline point paired with a material flag; ordering compares X only, which is what
    ''' CreateBar's Sort relies on.
    ''' </summary>
    Protected Class MaterialVector2D
        Implements IComparable(Of MaterialVector2D)
        Private m_IsStainlessSteel As Boolean = False
        Private m_Vector As Vector2D

        Public ReadOnly Property IsStainlessSteel As Boolean
            Get
                Return m_IsStainlessSteel
            End Get
        End Property

        Public Property Vector As Vector2D
            Get
                Return m_Vector
            End Get
            Set(value As Vector2D)
                m_Vector = value
            End Set
        End Property

        Public Sub New(ByVal vector As Vector2D, ByVal isStainlessSteel As Boolean)
            Me.m_Vector = vector
            Me.m_IsStainlessSteel = isStainlessSteel
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal isStainlessSteel As Boolean)
            Me.m_Vector = New Vector2D(x, y)
            Me.m_IsStainlessSteel = isStainlessSteel
        End Sub

        Public Function CompareTo(ByVal other As MaterialVector2D) As Integer Implements IComparable(Of MaterialVector2D).CompareTo
            Return Me.Vector.X.CompareTo(other.Vector.X)
        End Function

    End Class
End Class

''' <summary>
''' Lays out tension bars side by side. Bars with dx of 0.01 or less are skipped and do not advance
''' the position. Each other bar is shifted so the point from GetMidpoint sits at the origin, passed
''' to Drive with the origin and 90, and then moved by the running sum of dx.
''' </summary>
<Serializable>
Public Class TensionBarsOuOdPlan
    Inherits TensionBarPlanBase

    Public Sub New(ByVal tensionBars As ITensionBarList, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        Dim movingPos As Double = 0
        For i = 0 To tensionBars.Count - 1
            If tensionBars(i).PlanDelta.dx > 0.01 Then
                Dim planRow As New TensionBarOuOdPlan(tensionBars(i), viewPort)
                Dim bX, bY As Double
                tensionBars(i).GetBounds(bX, bY)
                bY = tensionBars(i).GetGreatestLengthDiameter()
                planRow.Move(-GetMidpoint(tensionBars(i)), 0)
                planRow.Drive(New vp_Point(), 90)
                Me.Add(planRow)
                movingPos += tensionBars(i).PlanDelta.dx
                planRow.Move(movingPos, 0)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sums the first three part lengths and half of the fourth; for example, 100, 50, 50 and 200
    ''' give 300. Each of the first four parts is cast to a length part, so all four must be length
    ''' parts.
    ''' </summary>
    Private Function GetMidpoint(ByVal bar As ITensionBar) As Double
        Dim tnP As ITensionBarPartLength
        Dim Length As Double = 0
        Dim i As Integer = 0
        Do
            tnP = CType(bar.Part.Item(i), ITensionBarPartLength)
            Length += tnP.Length
            Length -= CDbl(IIf(i = 3, tnP.Length / 2, 0))
            i += 1
        Loop Until i > 3
        Return Length
    End Function
End Class

<Serializable>
Public Class TensionBarOuOdPlan
    Inherits vp_PartPicture

    Public Sub New(ByVal tensionBar As ITensionBar, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        CreateBar(tensionBar)
    End Sub

    ''' <summary>
    ''' Places parts left to right with a running X offset; the Y offset depends on the part type.
    ''' </summary>
    Protected Overridable Sub CreateBar(ByVal tensionBar As ITensionBar)
        Dim partOffsetX As Double = 0
        Dim partOffsetY As Double = 0
        'Generate and add all parts
        For Each tbP As ITensionBarPart In tensionBar.Part
            If TypeOf tbP Is ITensionBarPartLength Then
                Dim tbpl As ITensionBarPartLength = CType(tbP, ITensionBarPartLength)
                ' This reduces to -tbP.ds / 2, which centres the part on the axis: bar ds 12 and
                ' part ds 10 give -6 + 1 = -5.
                partOffsetY = -tensionBar.ds / 2 + (tensionBar.ds - tbP.ds) / 2
                Dim part As ATensionBarPart = New TensionBarPartLength(tbpl, Viewport, partOffsetX, partOffsetY)
                Me.Add(part)
                partOffsetX += tbpl.Length
            ElseIf TypeOf tbP Is ITensionBarPartList Then
                Dim tbpa As ITensionBarPartList = CType(tbP, ITensionBarPartList)
                Dim startt As Double = CType(tbpa.Parts(0), ITensionBarPartLength).ds / 2
                Dim part As New TensionBarPartArcList(tbpa, False, Viewport, partOffsetX, -startt)
                Me.Add(part)
                ' A part list moves the offset by its end point in both X and Y. A following
                ' length or conduit part overwrites Y, so only a following shear stud uses the
                ' accumulated Y.
                partOffsetX += part.EndPoint.X

                partOffsetY += part.EndPoint.Y

            ElseIf TypeOf tbP Is ITensionBarPartArc Then
                ' A single arc part is neither drawn nor moves the offset.
                Dim tbpa As ITensionBarPartArc = CType(tbP, ITensionBarPartArc)
            ElseIf TypeOf tbP Is ITensionBarPartConduit Then
                Dim tbpc As ITensionBarPartConduit = CType(tbP, ITensionBarPartConduit)
                ' The conduit starts at its upper edge, half the diameter plus T above the axis.
                partOffsetY = tbpc.Diameter / 2 + tbpc.T
                Dim part As ATensionBarPart = New TensionBarPartConduitPlan(tbpc, Viewport, partOffsetX, partOffsetY)
                Me.Add(part)
                partOffsetX += tbpc.Length
            ElseIf TypeOf tbP Is ITensionBarPartShearStud Then
                Dim tbpss As ITensionBarPartShearStud = CType(tbP, ITensionBarPartShearStud)

                Dim part As ATensionBarPart = New TensionBarPartShearStud(tbpss, False, Viewport, partOffsetX, partOffsetY)
                Me.Add(part)
                Dim planLine As vp_Line = New vp_Line(Viewport)

                planLine.SetValue(CType(part, TensionBarPartShearStud).LineStartPoint, CType(part, TensionBarPartShearStud).LineEndPoint)
                Me.Add(planLine)
                ' A shear stud advances the offset by l1 + l2, and its line is drawn between the
                ' stud's own line points.
                partOffsetX += tbpss.l1 + tbpss.l2
            End If
        Next
    End Sub
End Class
