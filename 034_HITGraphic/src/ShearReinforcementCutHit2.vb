' Builds a cut drawing of a set of shear reinforcement bars as view pieces added to the base
' collection. Init picks one of two paths. If any bar name contains "-HT", each bar becomes a flat
' plan picture built from its traced outline (CreateBar, CreateConturPoints, CreateCurve) and
' cloned once per bar. Otherwise the first unmirrored bar and then the first mirrored bar are each
' split into runs of parts of equal material and drawn as ShearReinforcement pieces. The mirrored
' bar's pieces are appended after the others and then transformed in place, so the order of the
' collection matters.
Imports System.Text.RegularExpressions
Imports HIT.Contract
Imports SellaVia.Math
Imports SellaVia.ViewGraphic

Public Class ShearReinforcementCutHit2
    Inherits ShearReinforcementCutBase

#Region "Construktor"

    Public Sub New()

        MyBase.New
    End Sub

    Public Sub New(viewPort As vp_Viewport)

        MyBase.New(viewPort)
    End Sub

#End Region


    ''' <summary>
    ''' MyBase.Init runs before any piece is added. A single bar whose name contains "-HT" switches
    ''' the whole list to the straight drawing.
    ''' </summary>
    Public Overrides Sub Init(shearReinforcements As IShearReinforcementList, poly As IPolystyrolFoam)
        MyBase.Init(shearReinforcements, poly)
        If shearReinforcements.Where(Function(n) n.Name.Contains("-HT")).Count > 0 Then
            CreateStraightShearReinforcment(shearReinforcements)
        Else
            CreateArcShearReinforcment(shearReinforcements)
        End If
    End Sub

    ''' <summary>
    ''' Draws each bar as a positioned copy of a plan picture that is shared between neighbouring
    ''' bars of equal diameter.
    ''' </summary>
    Private Sub CreateStraightShearReinforcment(shearReinforcements As IShearReinforcementList)
        Dim barPicture As vp_PartPicture = Nothing
        Dim count As Integer = shearReinforcements.Count - 1
        For index = 0 To count
            ' The template is rebuilt only when the diameter differs from the previous bar's by
            ' more than 0.0001, so diameters 12, 12, 14 build two templates and three clones. The
            ' Nothing check short-circuits, so index - 1 is never read for the first bar.
            Dim shearReinforcement As IShearReinforcement = shearReinforcements(index)
            'Create new barPicture
            If barPicture Is Nothing OrElse Math.Abs(shearReinforcements(index - 1).Diameter - shearReinforcements(index).Diameter) > 0.0001 Then
                barPicture = CreateBar(shearReinforcement)
            End If

            ' The clone, not the shared template, is added and moved, so a later bar that reuses
            ' the template starts from its unmoved position.
            Dim clonePicture As vp_PartPicture = barPicture.Clone()
            MyBase.Add(clonePicture)

            clonePicture.Reset()

            ' Moving down by half the height centres the picture on y = 0 before the dY offset.
            ' Both moves happen before Drive, so they are expressed in the picture's frame as it
            ' is before that call.
            clonePicture.Move(0, -clonePicture.Bounds.Height / 2)
            clonePicture.Move(shearReinforcement.dY, 0)
            clonePicture.Drive(New vp_Point, 90)
        Next
    End Sub

    ''' <summary>
    ''' Splits a bar into consecutive runs of parts with the same IsStainlessSteel flag and adds one
    ''' ShearReinforcement per run, shifted by the bar's offsets. For flags false, false, true,
    ''' true, false the runs are 0–1, 2–3 and 4–4. The first unmirrored bar is drawn first, then the
    ''' first mirrored bar, whose pieces are flipped.
    ''' </summary>
    Private Sub CreateArcShearReinforcment(shearReinforcements As IShearReinforcementList)
        ' True when any bar is mirrored; it gates the second part below.
        Dim bool As Boolean = shearReinforcements.Any(Function(b) b.Mirrored)

        Dim bar As IShearReinforcement
        With shearReinforcements
            bar = .First(Function(b) Not b.Mirrored)
        End With

        Dim startIndex As Integer = -1
        Dim endIndex As Integer = -1
        Dim isSteel As Boolean
        ' A run is closed only when the flag changes, ending at idx - 1. The run still open when
        ' the loop ends is added after the loop.
        For idx As Integer = 0 To bar.Part.Count - 1
            'first part
            If startIndex < 0 Then
                startIndex = idx
                isSteel = bar.Part(idx).IsStainlessSteel
            ElseIf isSteel <> bar.Part(idx).IsStainlessSteel Then
                endIndex = idx - 1

                Dim rightBar As New ShearReinforcement(bar, Viewport, startIndex, endIndex)
                MyBase.Add(rightBar)
                rightBar.Move(bar.OffsetX, bar.OffsetY)

                isSteel = bar.Part(idx).IsStainlessSteel
                startIndex = idx
            End If
        Next

        'last part
        endIndex = bar.Part.Count - 1
        Dim leftBar As ShearReinforcement = New ShearReinforcement(bar, Viewport, startIndex, endIndex)
        MyBase.Add(leftBar)
        leftBar.Move(bar.OffsetX, bar.OffsetY)

        ' When the name does not match, every group value is an empty string, so JointWidth is
        ' empty and the horizontal shift below is skipped.
        Dim regex1 As String = "^HIT-QS-(?<diameter>\d{1,2})-(?<JointWidth>HP|SP)-(?<angle>\d{2,3})-(?<variante>\p{Lu})"
        Dim myRegex1 As New System.Text.RegularExpressions.Regex(regex1)
        Dim myMatch1 As Match = myRegex1.Match(bar.Name)

        Dim Variante As String = myMatch1.Groups("variante").Value.ToString
        Dim JointWidth As String = myMatch1.Groups("JointWidth").Value.ToString

        'second part
        If bool Then
            ' Pieces added from here on get index count and above, so the mirror loop below
            ' touches only the mirrored bar's pieces.
            Dim count = Collection.Count
            startIndex = -1
            endIndex = -1
            Reset()

            ' Height of everything drawn so far, taken after Reset. It is raised to cover the
            ' mirrored pieces too, and it sets the mirror point.
            Dim height As Double = MyBase.Bounds.Height


            ' The loop reuses the bar variable and leaves after the first mirrored bar, so only
            ' that one mirrored bar is drawn.
            For Each bar In shearReinforcements
                If bar.Mirrored Then
                    For idx As Integer = 0 To bar.Part.Count - 1
                        'first part
                        If startIndex < 0 Then
                            startIndex = idx
                            isSteel = (bar.Part(idx).IsStainlessSteel)
                        ElseIf isSteel <> bar.Part(idx).IsStainlessSteel Then
                            endIndex = idx - 1

                            leftBar = New ShearReinforcement(bar, Viewport, startIndex, endIndex)
                            MyBase.Add(leftBar)
                            leftBar.Move(bar.OffsetX, bar.OffsetY)

                            isSteel = (bar.Part(idx).IsStainlessSteel)
                            startIndex = idx
                        End If
                    Next

                    'last part
                    endIndex = bar.Part.Count - 1
                    Dim rightBar As ShearReinforcement
                    rightBar = New ShearReinforcement(bar, Viewport, startIndex, endIndex)
                    MyBase.Add(rightBar)
                    rightBar.Move(bar.OffsetX, bar.OffsetY)
                    Reset()
                    height = Math.Max(height, MyBase.Bounds.Height)

                    ' Each new piece is mirrored about (0, height) and then moved down by height.
                    Dim pointMirror As vp_Point = New vp_Point(0, height)
                    For j As Integer = count To Collection.Count - 1
                        Dim paste As vp_ViewBase = Collection(j)
                        paste.Mirror(pointMirror)
                        paste.Move(0, -height)

                        ' The joint shift applies only to a matched name and to bars with more
                        ' than two arc parts. JointW is 80 for HP and otherwise 120. For a piece
                        ' 300 wide with OffsetX 20 and HP, Right = 300 - (20 + 40) = 240, and the
                        ' piece moves by 155 - 240 = -85.
                        If JointWidth <> "" And (bar.Part.OfType(Of IShearReinforcementPartArc).Count > 2) Then
                            Dim JointW As Integer = IIf(JointWidth.Equals("HP"), 80, 120)
                            Dim Right As Double = paste.Bounds.Width - (Math.Abs(bar.OffsetX) + JointW / 2)
                            Dim delta As Double = 155 - Right
                            paste.Move(delta, 0)
                        End If
                    Next
                    bool = False
                    'only same azimuth
                    Exit For
                Else
                    If Not bool Then
                        Return
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds the plan picture of one bar from its outline and returns Nothing when the outline is
    ''' empty. If the material never changes, one ShearReinforcementPlan spans xMin to xMax.
    ''' Otherwise the outline points visible from above are split by material into consecutive spans
    ''' along X.
    ''' </summary>
    Private Function CreateBar(shearReinforcement As IShearReinforcement) As vp_PartPicture
        Dim partPicture As New vp_PartPicture(Viewport)
        Dim materialChanged As Boolean = False
        Dim contoureList As List(Of MaterialVector2D) = CreateConturPoints(shearReinforcement, materialChanged)
        ' Mirrored outlines are flipped about the X axis in place, before the extents are
        ' measured.
        If shearReinforcement.Mirrored Then
            For index = 0 To contoureList.Count - 1
                contoureList(index).Vector.Y *= -1
            Next
        End If

        If contoureList.Count = 0 Then
            Return Nothing
        End If

        Dim xMin As Double = contoureList(0).Vector.X
        Dim xMax As Double = contoureList(0).Vector.X
        Dim yMin As Double = contoureList(0).Vector.Y
        Dim yMax As Double = contoureList(0).Vector.Y
        For idx As Integer = 0 To contoureList.Count - 1
            xMin = Math.Min(xMin, contoureList(idx).Vector.X)
            xMax = Math.Max(xMax, contoureList(idx).Vector.X)

            yMin = Math.Min(yMin, contoureList(idx).Vector.Y)
            yMax = Math.Max(yMax, contoureList(idx).Vector.Y)
        Next

        If materialChanged Then
            '2024-06-16 neue Berechnung
            'Herausfinden der makrierten Striche
            Dim partList As New List(Of MaterialVector2D)

            'Schnittlinie oberhalb der Kontur
            Dim y As Double = yMax + 100

            ' A point is kept when the vertical segment from the cut line down to it crosses no
            ' outline edge other than the two edges meeting at that point. A crossing closer than
            ' 0.0001 to the point itself does not count. The kept points form the top side of the
            ' outline.
            For index = 0 To contoureList.Count - 1
                'Strich
                Dim c1 As New PointD(contoureList(index).Vector.X, y)
                Dim c2 As New PointD(contoureList(index).Vector.X, contoureList(index).Vector.Y)
                Dim s As PointD = Nothing
                For idx As Integer = 0 To contoureList.Count - 1
                    ' The edge end index wraps with Mod Count, so the last point pairs
                    ' with the start of the list.
                    Dim idx1 As Integer = (idx + 1) Mod contoureList.Count
                    If idx <> index And idx1 <> index Then
                        s = SellaVia.Math.Geo.CutLines(contoureList(idx).Vector.X, contoureList(idx).Vector.Y, contoureList(idx1).Vector.X, contoureList(idx1).Vector.Y,
                                         c1.X, c1.Y, c2.X, c2.Y, True, True)
                        If s IsNot Nothing Then
                            If SellaVia.Math.Geo.Distance(s, c2) < 0.0001 Then
                                s = Nothing
                            Else
                                Exit For
                            End If
                        End If
                    End If
                Next
                If s Is Nothing Then
                    partList.Add(contoureList(index))
                End If
            Next

            ' Sorting uses MaterialVector2D.CompareTo, so the kept points are ordered by X only.
            partList.Sort()

            'Strichpaare by Change
            Dim startIndex As Integer = -1
            Dim endIndex As Integer = -1
            Dim isSteel As Boolean
            ' A span ends at the first point of the new material (endIndex = index), so
            ' neighbouring spans share that X and leave no gap, and each span takes the material
            ' of the point before its end. Sorted X 0, 10, 20, 30 with flags false, false, true,
            ' true give spans 0–20 (false) and 20–30 (true).
            For index = 0 To partList.Count - 1
                'first part
                If startIndex < 0 Then
                    startIndex = index
                    isSteel = partList(index).IsStainlessSteel
                ElseIf isSteel <> partList(index).IsStainlessSteel Then
                    endIndex = index

                    Dim newPicture As New ShearReinforcementPlan(Viewport, shearReinforcement.Diameter, partList(startIndex).Vector.X, partList(endIndex).Vector.X, partList(endIndex - 1).IsStainlessSteel)
                    partPicture.Add(newPicture)
                    isSteel = partList(index).IsStainlessSteel
                    startIndex = index
                End If
            Next

            'last part
            endIndex = partList.Count - 1
            Dim lastPicture As New ShearReinforcementPlan(Viewport, shearReinforcement.Diameter, partList(startIndex).Vector.X, partList(endIndex).Vector.X, partList(endIndex).IsStainlessSteel)
            partPicture.Add(lastPicture)
        Else
            ' Without a material change the whole bar is one span in the material of its first
            ' part.
            Dim newPicture As New ShearReinforcementPlan(Viewport, shearReinforcement.Diameter, xMin, xMax, shearReinforcement.Part(0).IsStainlessSteel)
            partPicture.Add(newPicture)
        End If
        Return partPicture
    End Function

    ''' <summary>
    ''' Returns a closed outline of the bar. The forward pass walks the parts from (StartX, StartY)
    ''' on one side, a cap point crosses to the other side, and a backward pass walks the parts in
    ''' reverse. For one straight part from A to B, with n the Normal of AB and r half the diameter,
    ''' the points are A + n·r, B + n·r, B − n·r and A − n·r. materialChanged is set when a part's
    ''' flag differs from the part before it.
    ''' </summary>
    Private Function CreateConturPoints(shearReinforcement As IShearReinforcement, ByRef materialChanged As Boolean) As List(Of MaterialVector2D)
        Dim contoureList As New List(Of MaterialVector2D)
        materialChanged = False
        Dim radiusCorrection As Double = shearReinforcement.Diameter / 2
        Dim last As New Vector2D(shearReinforcement.StartX, shearReinforcement.StartY)
        Dim vec1, vec2, v As Vector2D

        Dim isStainlessSteel As Boolean = shearReinforcement.Part(0).IsStainlessSteel
        For index = 0 To shearReinforcement.Part.Count - 1
            If TypeOf shearReinforcement.Part(index) Is IShearReinforcementPartLength Then
                Dim part As IShearReinforcementPartLength = shearReinforcement.Part(index)
                vec1 = New Vector2D(0, 0)
                vec2 = New Vector2D(part.Length, 0)
                vec2.Rotate(part.Rotation)
                vec1 += last
                vec2 += last

                ' Only the first segment is offset along the normal. Later points chain from last,
                ' so the whole forward side inherits that offset.
                If contoureList.Count = 0 Then
                    v = (vec2 - vec1).Normal
                    v *= radiusCorrection
                    vec1 += v
                    vec2 += v
                End If

                last = vec2

                ' The start point is stored only once, for the first straight part; every part
                ' adds its end point.
                If contoureList.Count = 0 Then
                    contoureList.Add(New MaterialVector2D(vec1, shearReinforcement.Part(index).IsStainlessSteel))
                End If
                contoureList.Add(New MaterialVector2D(vec2, shearReinforcement.Part(index).IsStainlessSteel))

                If isStainlessSteel <> shearReinforcement.Part(index).IsStainlessSteel Then
                    materialChanged = True
                    isStainlessSteel = shearReinforcement.Part(index).IsStainlessSteel
                End If
            ElseIf TypeOf shearReinforcement.Part(index) Is IShearReinforcementPartArc Then
                Dim part As IShearReinforcementPartArc = shearReinforcement.Part(index)
                Dim radius As Double = part.Radius
                If part.ArcStart <= part.ArcEnd Then
                    radius += radiusCorrection
                Else
                    radius -= radiusCorrection
                End If
                ' Gives one point per 9° started, so a 90° sweep gives 10 points; the value is
                ' rounded when it is passed as the Integer count.
                Dim nRad = Math.Ceiling(Math.Abs(part.ArcEnd - part.ArcStart)) / 9

                ' CreateCurve takes the radius from the distance between the centre and the last
                ' point, so the arc continues from wherever the previous part ended.
                CreateCurve(contoureList, shearReinforcement.Part(index).IsStainlessSteel, part.Mx, part.My, part.ArcEnd - part.ArcStart, nRad)

                last = contoureList(contoureList.Count - 1).Vector

                If isStainlessSteel <> shearReinforcement.Part(index).IsStainlessSteel Then
                    materialChanged = True
                    isStainlessSteel = shearReinforcement.Part(index).IsStainlessSteel
                End If
            End If
        Next

        Dim contourPointCount As Integer = contoureList.Count - 1

        ' The cap point crosses to the other side. After a straight part it is the last point
        ' moved by twice r against the last segment's normal. After an arc it lies at the arc's
        ' end angle, on the radius reduced or increased by r depending on the sweep direction.
        If TypeOf shearReinforcement.Part(shearReinforcement.Part.Count - 1) Is IShearReinforcementPartLength Then
            vec1 = New Vector2D(contoureList(contourPointCount - 1).Vector.X, contoureList(contourPointCount - 1).Vector.Y)
            vec2 = New Vector2D(contoureList(contourPointCount).Vector.X, contoureList(contourPointCount).Vector.Y)

            v = (vec2 - vec1).Normal
            v *= (-radiusCorrection * 2)

            last = vec2 + v

        ElseIf TypeOf shearReinforcement.Part(shearReinforcement.Part.Count - 1) Is IShearReinforcementPartArc Then
            Dim part As IShearReinforcementPartArc = shearReinforcement.Part(shearReinforcement.Part.Count - 1)

            Dim radius As Double = part.Radius
            If part.ArcStart <= part.ArcEnd Then
                radius -= radiusCorrection
            Else
                radius += radiusCorrection
            End If

            vec1 = New Vector2D(radius, 0)
            vec1.Rotate(part.ArcEnd)
            vec1 += New Vector2D(part.Mx, part.My)

            last = vec1
        End If
        ' The cap point takes the material of the point before it.
        contoureList.Add(New MaterialVector2D(last, contoureList(contoureList.Count - 1).IsStainlessSteel))

        ' The backward pass reverses each part. Straight parts are walked at Rotation + 180, and
        ' arcs are swept from ArcEnd back toward ArcStart around the same centre.
        For index = shearReinforcement.Part.Count - 1 To 0 Step -1
            If TypeOf shearReinforcement.Part(index) Is IShearReinforcementPartLength Then
                Dim part As IShearReinforcementPartLength = shearReinforcement.Part(index)
                vec1 = New Vector2D(0, 0)
                vec2 = New Vector2D(part.Length, 0)
                vec2.Rotate(part.Rotation + 180)
                vec1 += last
                vec2 += last
                last = vec2
                contoureList.Add(New MaterialVector2D(vec2, shearReinforcement.Part(index).IsStainlessSteel))
            ElseIf TypeOf shearReinforcement.Part(index) Is IShearReinforcementPartArc Then
                Dim part As IShearReinforcementPartArc = shearReinforcement.Part(index)
                Dim radius As Double = part.Radius
                Dim arcEnd As Double = part.ArcEnd
                Dim arcStart As Double = part.ArcStart
                If arcEnd <= arcStart Then
                    radius += radiusCorrection
                Else
                    radius -= radiusCorrection
                End If
                Dim nRad = Math.Ceiling(Math.Abs(arcStart - arcEnd)) / 9

                CreateCurve(contoureList, shearReinforcement.Part(index).IsStainlessSteel, part.Mx, part.My, arcStart - arcEnd, nRad)

                last = contoureList(contoureList.Count - 1).Vector
            End If
        Next

        Return contoureList
    End Function

    ''' <summary>
    ''' Appends nRad points on a circle around (x, y). The circle starts at the angle of the list's
    ''' last point, converted to degrees and brought into 0–360, and steps by Alfa / nRad. The start
    ''' point is not added again. Alfa 90 with nRad 10 adds 10 points 9° apart, the last one at
    ''' start + 90°; nRad 0 adds none.
    ''' </summary>
    Private Sub CreateCurve(vectorList As List(Of MaterialVector2D), IsStainlessSteel As Boolean, x As Double, y As Double, Alfa As Double, nRad As Integer)
        Dim radius As Double = SellaVia.Math.Geo.Distance(x, y, vectorList(vectorList.Count - 1).Vector.X, vectorList(vectorList.Count - 1).Vector.Y)
        Dim phi As Double = Math.Atan2(vectorList(vectorList.Count - 1).Vector.Y - y, vectorList(vectorList.Count - 1).Vector.X - x) * 180 / Math.PI
        If phi < 0 Then phi += 360

        Dim a As Double = Alfa / nRad
        For index = 1 To nRad
            Dim vec As New Vector2D(radius, 0)
            vec.Rotate(phi + (index * a))
            vec += New Vector2D(x, y)
            vectorList.Add(New MaterialVector2D(vec, IsStainlessSteel))
        Next

    End Sub

    ''' <summary>
    ''' An outline point paired with the material of the part that produced it. Vector is settable
    ''' and its Y is negated in place for mirrored bars. CompareTo compares X only, so points with
    ''' equal X keep no defined order after List.Sort.
    ''' </summary>
    Private Class MaterialVector2D
        Implements IComparable(Of MaterialVector2D)

        Public ReadOnly Property IsStainlessSteel As Boolean = False

        Public Property Vector As Vector2D

        Public Sub New(vector As Vector2D, isStainlessSteel As Boolean)
            Me.Vector = vector
            Me.IsStainlessSteel = isStainlessSteel
        End Sub

        Public Sub New(x As Double, y As Double, isStainlessSteel As Boolean)
            Me.Vector = New Vector2D(x, y)
            Me.IsStainlessSteel = isStainlessSteel
        End Sub


        Public Function CompareTo(other As MaterialVector2D) As Integer Implements IComparable(Of MaterialVector2D).CompareTo
            Return Me.Vector.X.CompareTo(other.Vector.X)
        End Function
    End Class

End Class
