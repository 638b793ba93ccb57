' Builds the sectional and plan drawings of stirrups and tension bars as polygons on a shared
' vp_Viewport. The stirrup subclass wraps the base stirrup outline with straight leg rectangles.
' The cut and plan collections place one stirrup object per entry and pick the subclass from
' BarType. The tension-bar cut draws two bar pieces joined by a sleeve outline. Each picture must
' have its Viewport set before drawing, because every fill first maps its points through
' Viewport.TransformPoint. Stirrup legs are filled from fields that only a CreatePolygon call
' assigns, so that call must come before FillBrush.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports SellaVia.Common.vp_Functions
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Contract.Old
Imports HIT.Infrastructure

Namespace Old

    ''' <summary>
    ''' Stirrup for BarType 1. The base class draws its outline in `bar` with leg length a instead
    ''' of l1 and l2. Separate leg pieces, leftBar and rightBar, then make up the remaining leg
    ''' length on either side.
    ''' </summary>
    <Serializable>
    Public Class ShearReinforcementHIT1
        Inherits ShearReinforcement


        ''' <summary>
        ''' Every CreatePolygon overload assigns both fields and FillBrush reads them, so FillBrush
        ''' is only usable after one CreatePolygon call.
        ''' </summary>
        Private leftBar As vp_Polygon
        Private rightBar As vp_Polygon

        Public Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' Zeichnet den Querkraftbügel inkl Anker
        ''' </summary>
        Protected Overrides Sub CreatePolygon(ds As Double, l1 As Double, lm As Double, l2 As Double, height As Double,
                                              dBR As Double, alfa As Double, beta As Double)
            ' a is the leg length handed to the base class. Off 90° (tolerance 0.001): a = 100 -
            ' ((lm - 33)/2 - dBR/2·sin β)/cos β - (π·dBR/360)(alfa + β). Example: lm = 133, dBR =
            ' 20, alfa = β = 0 gives 100 - 50 - 0 = 50. At β = 90 the cosine term is dropped
            ' because cos 90° ≈ 0 would blow up the division. Example: dBR = 20, alfa = 0 gives
            ' 100 - 0.1745·90 ≈ 84.29.
            Dim a As Double
            Dim a0 As Double = 33
            If Math.Abs(beta - 90) > 0.001 Then
                a = 1 * (100 - ((((lm - a0) / 2 - (dBR / 2 * Math.Sin(beta * Math.PI / 180))) / Math.Cos(beta * Math.PI / 180)) +
                    (Math _
                    .PI * dBR / 2 / 180) * (alfa + beta)))
            Else
                a = 1 * (100 - (Math.PI * dBR / 2 / 180) * (alfa + beta))
            End If

            ' The left piece spans l1 - a from the origin (150 for l1 = 200, a = 50). It is added
            ' before the base outline, so it is filled in that order.
            leftBar = New vp_Rectangle()
            Add(leftBar)
            DirectCast(leftBar, vp_Rectangle).SetValue(0, 0, l1 - a, ds)
            ' For a tilted leg, the piece is rotated by -alfa degrees about (l1, dBR/2 + ds). The
            ' point (0, ds/2) is rotated the same way, and its new X is stored in dxAlfa. Moving
            ' back by that X puts the piece's rotated start at x = 0.
            If Not alfa = 0 Then
                Dim p As New vp_Point(l1, dBR / 2 + ds)
                leftBar.Drive(p, -alfa)
                Dim p2 As New vp_Point(0, ds / 2)
                Geo.DrivePoint_DEG(p2, p, -alfa)
                dxAlfa = p2.X
                leftBar.Move(-dxAlfa, 0)
            End If

            ' The base outline is built with leg lengths a. It is then pushed right by the
            ' horizontal projection of the left piece, (l1 - a)·|cos alfa|: 150 for l1 = 200, a =
            ' 50, alfa = 0.
            MyBase.CreatePolygon(ds, a, lm, a, height, dBR, alfa, beta)
            bar.Move((l1 - a) * Math.Abs(Math.Cos(alfa * Math.PI / 180)), 0)

            ' The right piece sits at height - ds. Its x offset is l1·|cos alfa| + lm minus
            ' sin(alfa)·(dBR + ds)/2, which is just l1 + lm when alfa = 0. It is then rotated
            ' about that same x at height - (dBR/2 + ds).
            rightBar = New vp_Rectangle()
            Add(rightBar)
            DirectCast(rightBar, vp_Rectangle).SetValue(a, 0, l2, ds)
            rightBar.Move(l1 * Math.Abs(Math.Cos(alfa * Math.PI / 180)) + lm - Math.Sin(alfa * Math.PI / 180) * (dBR + ds) / 2,
                height - ds)
            If Not alfa = 0 Then
                Dim p As New vp_Point((l1 * Math.Abs(Math.Cos(alfa * Math.PI / 180))) + lm - Math.Sin(alfa * Math.PI / 180) * (dBR + ds) / 2,
                height - (dBR / 2 + ds))
                rightBar.Drive(p, -alfa)
            End If
        End Sub


        ''' <summary>
        ''' Zeichnet den Querkraftbügel inkl Anker
        ''' </summary>
        Protected Overrides Sub CreatePolygon(ds As Double, l1 As Double, lm As Double, l2 As Double, height As Double,
                                              dBR As Double, alfa1 As Double, alfa2 As Double, beta As Double)

            ' Same steps as the single-angle overload, except that alfa1 governs a, the left piece
            ' and the outline shift, while alfa2 supplies the right piece's sine correction and
            ' rotation. The right piece's x offset mixes cos alfa1 with sin alfa2.
            Dim a As Double
            Dim a0 As Double = 33
            If Math.Abs(beta - 90) > 0.001 Then
                a = 1 * (100 - ((((lm - a0) / 2 - (dBR / 2 * Math.Sin(beta * Math.PI / 180))) / Math.Cos(beta * Math.PI / 180)) +
                    (Math _
                    .PI * dBR / 2 / 180) * (alfa1 + beta)))
            Else
                a = 1 * (100 - (Math.PI * dBR / 2 / 180) * (alfa1 + beta))
            End If

            leftBar = New vp_Rectangle()
            Add(leftBar)
            DirectCast(leftBar, vp_Rectangle).SetValue(0, 0, l1 - a, ds)
            If Not alfa1 = 0 Then
                Dim p As New vp_Point(l1, dBR / 2 + ds)
                leftBar.Drive(p, -alfa1)
                Dim p2 As New vp_Point(0, ds / 2)
                Geo.DrivePoint_DEG(p2, p, -alfa1)
                dxAlfa = p2.X
                leftBar.Move(-dxAlfa, 0)
            End If

            MyBase.CreatePolygon(ds, a, lm, a, height, dBR, alfa1, alfa2, beta)
            bar.Move((l1 - a) * Math.Abs(Math.Cos(alfa1 * Math.PI / 180)), 0)

            rightBar = New vp_Rectangle()
            Add(rightBar)
            DirectCast(rightBar, vp_Rectangle).SetValue(a, 0, l2, ds)
            rightBar.Move(l1 * Math.Abs(Math.Cos(alfa1 * Math.PI / 180)) + lm - Math.Sin(alfa2 * Math.PI / 180) * (dBR + ds) / 2,
                height - ds)
            If Not alfa2 = 0 Then
                Dim p As New vp_Point(l1 * Math.Abs(Math.Cos(alfa1 * Math.PI / 180)) + lm - Math.Sin(alfa2 * Math.PI / 180) * (dBR + ds) / 2,
                height - (dBR / 2 + ds))
                rightBar.Drive(p, -alfa2)
            End If
        End Sub

        ''' <summary>
        ''' This overload does not shorten the legs: the base receives l1 and l2 unchanged. Only the
        ''' left-leg rotation offset dxAlfa is worked out here and reused to shift the base outline.
        ''' </summary>
        Protected Overrides Sub CreatePolygon(ds As Double, l1 As Double, lm As Double, l2 As Double, height As Double,
                                              dBR As Double, alfa1 As Double, alfa2 As Double, beta As Double, l3 As Double,
                                              wAlpha As Double, wBeta As Double, lh As Double)
            Dim vl As Double
            Dim dxD As Double
            Dim vw As Double
            Dim vx As Double
            Dim vy As Double
            Dim a0 As Double = 33
            If Math.Abs(beta - 90) > 0.001 Then
                vx = ((lm - a0) / 2 - (dBR / 2 * (Math.Sin(beta * Math.PI / 180)))) / Math.Cos(beta * Math.PI / 180)
                vy = (Math.PI * dBR / 2 / 180)
            Else
                vx = 0
                vy = (Math.PI * dBR / 2 / 180)
            End If

            dxD = dBR / 2

            vw = (alfa1 / 180 * Math.PI)

            vl = (alfa2 / 180)

            vl = (beta / 180)

            vl = (wAlpha / 180)

            vl = (wBeta / 180)
            ' dxAlfa is reset so that a zero alfa1 leaves no shift from an earlier call on the
            ' same object.
            dxAlfa = 0

            leftBar = New vp_Rectangle()

            ' leftBar is rotated here but not passed to Add, so it only appears through
            ' FillBrush's explicit fill.
            If (Not (alfa1 = 0)) Then
                Dim p As vp_Point = New vp_Point(l1, ((dBR / 2) _
                                + ds))
                leftBar.Drive(p, (-1 * alfa1))
                Dim p2 As vp_Point = New vp_Point(0, (ds / 2))
                Geo.DrivePoint_DEG(p2, p, (-1 * alfa1))
                dxAlfa = p2.X
                leftBar.Move(-dxAlfa, 0)
            End If

            ' After the base builds its outline, `bar` is moved left by the same dxAlfa found for
            ' the rotated left start point.
            MyBase.CreatePolygon(ds, l1, lm, l2, height, dBR, alfa1, alfa2, beta, l3, wAlpha, wBeta, lh)
            Dim steg As Integer = CInt(Math.Ceiling(alfa1 + beta) / 9)
            vl = (Math.Sin(vw))
            vw = (Math.Cos(vw))
            steg = CInt(Math.Ceiling(180) / 9)

            ' rightBar gets a new vp_Polygon, and no points are added to it in this overload.
            rightBar = New vp_Polygon()

            If (Not (alfa1 = 0)) Then
                bar.Move(-dxAlfa, 0)
            End If

        End Sub

        ''' <summary>
        ''' Same pattern as the l3 overload, with a single angle alfa. leftBar is not rotated here;
        ''' only the point (0, ds/2) is turned about (l1, dBR/2 + ds) to get dxAlfa.
        ''' </summary>
        Protected Overrides Sub CreatePolygon(ds As Double, l1 As Double, lm As Double, l2 As Double, height As Double,
                                              dBR As Double, alfa As Double, beta As Double, endLength As Double, arcDiameter As Double)
            Dim vl As Double
            Dim vw As Double
            Dim dxD As Double
            Dim vx As Double
            Dim vy As Double
            dxD = dBR / 2
            vl = alfa / 180
            vw = beta / 180
            dxAlfa = 0
            Dim a0 As Double = 33
            If Math.Abs(beta - 90) > 0.001 Then
                vx = ((lm - a0) / 2 - (dBR / 2 * (Math.Sin(beta * Math.PI / 180)))) / Math.Cos(beta * Math.PI / 180)
                vy = (Math.PI * dBR / 2 / 180)
            Else
                vx = 0
                vy = (Math.PI * dBR / 2 / 180)
            End If
            leftBar = New vp_Rectangle()

            If (Not (alfa = 0)) Then
                Dim p As vp_Point = New vp_Point(l1, ((dBR / 2) _
                                + ds))
                Dim p2 As vp_Point = New vp_Point(0, (ds / 2))
                Geo.DrivePoint_DEG(p2, p, (-1 * alfa))
                dxAlfa = p2.X
                leftBar.Move(-dxAlfa, 0)
            End If

            ' The base gets the unchanged lengths plus endLength and arcDiameter, and is then
            ' shifted by -dxAlfa when alfa is non-zero.
            MyBase.CreatePolygon(ds, l1, lm, l2, height, dBR, alfa, beta, endLength, arcDiameter)
            Dim steg As Integer = CInt(Math.Ceiling(180) / 9)
            rightBar = New vp_Polygon()

            If (Not (alfa = 0)) Then
                bar.Move(-dxAlfa, 0)
            End If

        End Sub

        ''' <summary>
        ''' Each point is first mapped through Viewport.TransformPoint, which supplies the
        ''' XDraw/YDraw values read on the next line. The fill only happens with at least three
        ''' points (upper bound above 1); smaller polygons draw nothing. The gradient runs from the
        ''' first point toward pOut and mirrors past its ends (TileFlipX). The brush is disposed
        ''' right after the fill.
        ''' </summary>
        Private Sub DrawBrush(g As Graphics, poly As vp_Polygon, Color1 As Color, Color2 As Color)
            Dim mP(poly.Count - 1) As PointF
            If mP.GetUpperBound(0) > 1 Then
                For i As Integer = 0 To mP.GetUpperBound(0)
                    Viewport.TransformPoint(poly.Point(i))
                    mP(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
                Next
                ' This is half of the last point's draw coordinate: with the last point at X = 300,
                ' pOut.X = 150.
                Dim pOut As New PointF(poly.Point(poly.Count - 1).XDraw / 2,
                        poly.Point(poly.Count - 1).YDraw / 2)
                Dim bg As Drawing2D.LinearGradientBrush
                bg = New Drawing2D.LinearGradientBrush(New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw), pOut, Color1, Color2)
                bg.WrapMode = WrapMode.TileFlipX
                g.FillPolygon(bg, mP)
                bg.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Fills the left leg grey, the whole base outline (indices 0 to Count - 1) blue, then the
        ''' right leg grey over the full index range of rightBar.
        ''' </summary>
        Protected Overrides Sub FillBrush(objG As Graphics)
            DrawBrush(objG, leftBar, Color.Gray, Color.LightGray)
            DrawRoundBrush(objG, 0, bar.Count - 1, Color.RoyalBlue, Color.DeepSkyBlue)
            DrawRoundBrush(objG, rightBar, 0, rightBar.Count - 1, Color.Gray, Color.LightGray)
        End Sub

    End Class

    ''' <summary>
    ''' Sectional view of all stirrups. The stirrups of the first list are always drawn. One extra
    ''' mirrored stirrup is drawn only when some entry is flagged mirrored but none of the first
    ''' list's odd positions is.
    ''' </summary>
    <Serializable>
    Public Class ShearReinforcementCut
        Inherits ShearReinforcementCutBase

        Public Sub New(shearReinforcements As IShearReinforcements, poly As IPolystyrolFoam, viewPort As vp_Viewport)
            ' The first scan sets mirror if any entry in any list is flagged. The inner Exit For
            ' and the outer check stop at the first hit.
            Dim mirror As Boolean = False

            For Each slist As Contract.Old.IShearReinforcementList In shearReinforcements.ShearList
                For j As Integer = 0 To slist.ShearList.Count - 1
                    If DirectCast(slist.ShearList(j), Contract.Old.IShearReinforcement).mirrored Then
                        mirror = True
                        Exit For
                    End If
                Next

                If mirror Then Exit For
            Next

            Viewport = viewPort
            ' Only the first list is walked here. pRef centres each stirrup on x = 0 (x = -l1 -
            ' lm/2, e.g. -266.5 for l1 = 200, lm = 133) and lowers the list's y by ds/2. Every
            ' object's type comes from the BarType of that list's first entry.
            If shearReinforcements.ShearList.Count <> 0 Then
                Dim sList As Contract.Old.IShearReinforcementList = shearReinforcements.ShearList(0)
                For a As Integer = 0 To sList.ShearList.Count - 1
                    Dim shearStandard As IShearReinforcementStandard = sList.ShearList(a)
                    Dim shear As ShearReinforcement = GetShearReinforcementObject(sList)
                    Dim pRef As New vp_Point(-shearStandard.l1 - shearStandard.lm / 2,
                                             sList.dxPoint.y - shearStandard.ds / 2)

                    Add(shear)

                    SetValuesAndShift(shear, pRef, shearStandard)


                    ' Flagged entries at odd positions (1, 3, …) are flipped about pRef and raised
                    ' by height. Clearing mirror then suppresses the fallback pass below.
                    If DirectCast(shearStandard, Contract.Old.IShearReinforcement).mirrored AndAlso (a Mod 2) = 1 Then
                        shear.Mirror(pRef, 0)
                        shear.Move(0, shearStandard.height)
                        mirror = False
                    End If
                Next
                ' Fallback: walks all lists and draws only the first flagged entry found, which
                ' may come from the first list again, flipped and raised by height. Setting mirror
                ' to False before Exit For makes the outer loop stop too.
                If mirror Then
                    For Each mirroredList As Contract.Old.IShearReinforcementList In shearReinforcements.ShearList
                        For j As Integer = 0 To mirroredList.ShearList.Count - 1
                            Dim shearStandard As IShearReinforcementStandard = mirroredList.ShearList(j)
                            If DirectCast(shearStandard, Contract.Old.IShearReinforcement).mirrored Then
                                mirror = False
                                Dim shear As ShearReinforcement = GetShearReinforcementObject(mirroredList)
                                Dim pRef As New vp_Point(-shearStandard.l1 - shearStandard.lm / 2,
                                mirroredList.dxPoint.y - shearStandard.ds / 2)
                                Add(shear)
                                SetValuesAndShift(shear, pRef, shearStandard)

                                If DirectCast(shearStandard, Contract.Old.IShearReinforcement).mirrored Then
                                    shear.Mirror(pRef, 0)
                                    shear.Move(0, shearStandard.height)
                                    mirror = False
                                End If

                                mirror = False
                                Exit For
                            End If
                        Next
                        If Not mirror Then Exit For
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the stirrup's values by the first matching interface, which decides the SetValues
        ''' overload, and shifts it by the shortening of the inclined left leg.
        ''' </summary>
        Private Shared Sub SetValuesAndShift(shear As ShearReinforcement, pRef As vp_Point, shearStandard As IShearReinforcementStandard)
            ' The checks run in a fixed order (ALD, W, QS6Typ1, then plain), so an object matching
            ' several interfaces takes the first branch. ALD passes a single angle with EndLength
            ' and ArcDiameter, W adds l3 and the w angles, and QS6Typ1 also passes lh. Every
            ' branch shifts by (1 - |cos Alfa1|)·l1: 100 for Alfa1 = 60, l1 = 200, and 0 for Alfa1
            ' = 0.
            If TypeOf shearStandard Is IShearReinforcementALD Then
                Dim alDShear As IShearReinforcementALD = DirectCast(shearStandard, IShearReinforcementALD)
                shear.SetValues(pRef, alDShear.ds, alDShear.l1, alDShear.lm, alDShear.l2, alDShear.height, alDShear.dBR,
                                alDShear.Alfa1, alDShear.Beta, alDShear.EndLength, alDShear.ArcDiameter)
                shear.Move((1 - Math.Abs(Math.Cos((shearStandard.Alfa1 * Math.PI) / 180))) * shearStandard.l1, 0)
            ElseIf TypeOf shearStandard Is IShearReinforcementW Then
                Dim wShear As IShearReinforcementW = DirectCast(shearStandard, IShearReinforcementW)
                shear.SetValues(pRef, wShear.ds, wShear.l1, wShear.lm, wShear.l2, wShear.height, wShear.dBR, wShear.Alfa1,
                                wShear.Alfa2, wShear.Beta, wShear.l3, wShear.wAlpha,
                                wShear.wBeta)
                shear.Move((1 - Math.Abs(Math.Cos((shearStandard.Alfa1 * Math.PI) / 180))) * shearStandard.l1, 0)
            ElseIf TypeOf shearStandard Is IQS6Typ1 Then
                Dim qs6Typ1 As IQS6Typ1 = DirectCast(shearStandard, IQS6Typ1)
                shear.SetValues(pRef, qs6Typ1.ds, qs6Typ1.l1, qs6Typ1.lm, qs6Typ1.l2, qs6Typ1.height, qs6Typ1.dBR, qs6Typ1.Alfa1,
                                qs6Typ1.Alfa2, qs6Typ1.Beta, qs6Typ1.l3, qs6Typ1.wAlpha,
                                qs6Typ1.wBeta, qs6Typ1.lh)
                shear.Move((1 - Math.Abs(Math.Cos((shearStandard.Alfa1 * Math.PI) / 180))) * shearStandard.l1, 0)
            Else
                shear.SetValues(pRef, shearStandard.ds, shearStandard.l1, shearStandard.lm, shearStandard.l2, shearStandard.height,
                                shearStandard.dBR, shearStandard.Alfa1, shearStandard.Alfa2, shearStandard.Beta)
                shear.Move((1 - Math.Abs(Math.Cos((shearStandard.Alfa1 * Math.PI) / 180))) * shearStandard.l1, 0)
            End If
        End Sub

        ''' <summary>
        ''' The list's first entry decides the type, so the list must be non-empty and that entry
        ''' must cast to IShearReinforcement. BarType 1 yields the leg-piece subclass; any other
        ''' value yields the base class.
        ''' </summary>
        Private Function GetShearReinforcementObject(shearReinforcementList As Contract.Old.IShearReinforcementList) As ShearReinforcement

            Dim barType As Integer = DirectCast(shearReinforcementList.ShearList(0), Contract.Old.IShearReinforcement).BarType

            Select Case barType
                Case 1
                    Return New ShearReinforcementHIT1()
                Case Else
                    Return New ShearReinforcement()
            End Select
        End Function

    End Class

    ''' <summary>
    ''' Draws the first bar of the list centred on x = 0, lowered by ds/2 and moved to its
    ''' dxPoint.y. A second bar is drawn only when its dxPoint.dx is exactly 0.0; entries beyond the
    ''' second are ignored. BarList must hold at least one bar.
    ''' </summary>
    <Serializable>
    Public Class TensionBarsCut
        Inherits TensionBarCutBase

        Public Sub New(tensionBars As Contract.Old.ITensionBars, baseInfo As IBaseInfo, poly As IPolystyrolFoam, viewPort As vp_Viewport)
            Viewport = viewPort

            Dim tb As New TensionBarCut(tensionBars.BarList(0), viewPort)
            tb.Move(-tensionBars.BarList(0).l / 2, -tensionBars.BarList(0).ds / 2 + tensionBars.BarList(0).dxPoint.y)
            Add(tb)
            If tensionBars.BarList.Count > 1 Then
                If tensionBars.BarList(1).dxPoint.dx = 0.0 Then
                    tb = New TensionBarCut(tensionBars.BarList(1), viewPort)
                    tb.Move(-tensionBars.BarList(1).l / 2, -tensionBars.BarList(1).ds / 2 + tensionBars.BarList(1).dxPoint.y)
                    Add(tb)
                End If
            End If


        End Sub

    End Class

    <Serializable>
    Public Class TensionBarCut
        Inherits vp_PartPicture

        Private sleeve As vp_Polygon
        Private leftBar As vp_Rectangle
        Private rightBar As vp_Rectangle

        Public Sub New(tensionBar As Contract.Old.ITensionBar, viewPort As vp_Viewport)
            MyBase.New()
            Viewport = viewPort
            ' endLength is the gap between the two bar pieces that the sleeve fills: 210 by
            ' default, 280 for BarType 1.
            Dim endLength As Double = 210
            If tensionBar.BarType = 1 Then
                endLength = 280
            End If
            leftBar = New vp_Rectangle()
            Add(leftBar)
            ' The right piece is a copy of the left one shifted by (l + endLength)/2. For l = 1000
            ' and endLength = 210 that is 605, which equals the left piece's length of 395 plus
            ' the 210 gap.
            leftBar.SetValueC(0, 0, (tensionBar.l - endLength) / 2, tensionBar.ds)

            rightBar = DirectCast(leftBar.Clone(), vp_Rectangle)
            Add(rightBar)
            rightBar.Move((tensionBar.l + endLength) / 2, 0)

            sleeve = New vp_Polygon
            Add(sleeve)
            ' BarType 0 outline: ends of height steg = 14. dsLip = (14 - 22)/2 = -4, so the middle
            ' widens to 22, spanning y from -4 to 18, joined by sloped runs of 20. With endLength
            ' 210 the flat middle spans x from 50 to 160. The y shift -(14 - ds)/2 centres the
            ' 14-high ends on the bar, e.g. -2 for ds = 10. Any BarType other than 0 or 1 leaves
            ' the sleeve empty, so nothing is filled for it.
            Select Case tensionBar.BarType
                Case 0
                    Dim dxBase As Double = 30
                    Dim dxSteg As Double = 20
                    Dim dsSteg As Double = 22
                    Dim steg As Double = 14
                    Dim dsLip As Double = (steg - dsSteg) / 2

                    sleeve.NewPoint(0, 0)
                    sleeve.NewPoint(dxBase, 0)
                    sleeve.NewPointDelta(dxSteg, dsLip)
                    sleeve.NewPointDelta(endLength - 2 * (dxBase + dxSteg), 0)
                    sleeve.NewPointDelta(dxSteg, -dsLip)
                    sleeve.NewPointDelta(dxBase, 0)
                    sleeve.NewPointDelta(0, steg)
                    sleeve.NewPointDelta(-dxBase, 0)
                    sleeve.NewPointDelta(-dxSteg, -dsLip)
                    sleeve.NewPointDelta(-1 * endLength + 2 * (dxBase + dxSteg), 0)
                    sleeve.NewPointDelta(-dxSteg, dsLip)
                    sleeve.NewPointDelta(-dxBase, 0)
                    sleeve.Move((tensionBar.l - endLength) / 2, -(steg - tensionBar.ds) / 2)
                Case 1
                    sleeve.NewPoint(0, 0)
                    sleeve.NewPointDelta(endLength, 0)
                    sleeve.NewPointDelta(0, tensionBar.ds)
                    sleeve.NewPointDelta(-1 * endLength, 0)
                    sleeve.Move((tensionBar.l - endLength) / 2, 0)
            End Select
        End Sub

        ''' <summary>
        ''' Same gradient fill as the stirrup's DrawBrush, with the same three-point minimum and
        ''' viewport mapping.
        ''' </summary>
        Private Sub DrawBrush(g As Graphics, poly As vp_Polygon, Color1 As Color, Color2 As Color)
            Dim mP(poly.Count - 1) As PointF
            If mP.GetUpperBound(0) > 1 Then
                For i As Integer = 0 To mP.GetUpperBound(0)
                    Viewport.TransformPoint(poly.Point(i))
                    mP(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
                Next
                Dim pOut As New PointF(poly.Point(poly.Count - 1).XDraw / 2,
                                       poly.Point(poly.Count - 1).YDraw / 2)
                Dim bg As Drawing2D.LinearGradientBrush
                bg = New Drawing2D.LinearGradientBrush(New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw), pOut, Color1, Color2)
                bg.WrapMode = WrapMode.TileFlipX
                g.FillPolygon(bg, mP)
                bg.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Alles zeichnen
        ''' </summary>
        Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
            ' The sleeve is filled between the two bar pieces, and the base Draw runs after all
            ' three fills.
            DrawBrush(objG, leftBar, Color.Gray, Color.LightGray)
            DrawBrush(objG, sleeve, Color.RoyalBlue, Color.DeepSkyBlue)
            DrawBrush(objG, rightBar, Color.Gray, Color.LightGray)

            MyBase.Draw(objG)
        End Sub

    End Class


    ''' <summary>
    ''' Plan view. x accumulates each list's dxPoint.dx, so every dx is relative to the previous
    ''' list: dx values of 100 and 250 place the lists at 100 and 350. Each stirrup is centred as in
    ''' the cut view and turned 90° about the origin. The leg-shortening shift (1 - |cos Alfa1|)·l1
    ''' is then applied in y, since the stirrup is now turned.
    ''' </summary>
    <Serializable>
    Public Class ShearReinforcementsPlan
        Inherits ShearReinforcementsPlanBase

        Public Sub New(shearReinforcements As IShearReinforcements, poly As IPolystyrolFoam, viewPort As vp_Viewport)
            Viewport = viewPort
            Dim x As Double = 0.0
            For Each shearList As Contract.Old.IShearReinforcementList In shearReinforcements.ShearList
                x = x + shearList.dxPoint.dx
                For Each shearReinforcementStandard As IShearReinforcementStandard In shearList.ShearList
                    Dim shearPlan As ShearReinforcementPlan = GetShearReinforcementObject(shearReinforcementStandard, viewPort)
                    shearPlan.Move(-shearReinforcementStandard.l1 - shearReinforcementStandard.lm / 2,
                                   -shearReinforcementStandard.ds / 2)
                    shearPlan.Drive(New vp_Point(), 90.0)
                    Add(shearPlan)
                    shearPlan.Move(x, (1 - Math.Abs(Math.Cos((shearReinforcementStandard.Alfa1 * Math.PI) / 180))) *
                                   shearReinforcementStandard.l1)
                    ' The entry at position 0 of its list moves left by ds/2 and all later entries
                    ' move right by ds/2. IndexOf reports the first matching position, so a
                    ' repeated entry counts as position 0.
                    If shearList.ShearList.IndexOf(shearReinforcementStandard) = 0 Then
                        shearPlan.Move(-shearReinforcementStandard.ds / 2, 0)
                    Else
                        shearPlan.Move(+shearReinforcementStandard.ds / 2, 0)
                    End If
                Next
            Next
        End Sub

        Private Function GetShearReinforcementObject(shearReinforcementStandard As IShearReinforcementStandard,
                                                     viewPort As vp_Viewport) _
            As ShearReinforcementPlan

            ' Unlike the cut view, the type is picked from each entry's own BarType rather than
            ' the list's first entry.
            Dim barType As Integer = DirectCast(shearReinforcementStandard, Contract.Old.IShearReinforcement).BarType

            Select Case barType
                Case 1
                    Return New ShearReinforcementPlanHIT1(shearReinforcementStandard, viewPort)
                Case Else
                    Return New ShearReinforcementPlan(shearReinforcementStandard, viewPort)
            End Select
        End Function

    End Class

End Namespace
