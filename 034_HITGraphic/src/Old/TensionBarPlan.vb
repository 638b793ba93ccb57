' Draws a tension bar in plan as two grey bar pieces with a blue sleeve between them. CreateBar
' sizes the sleeve from BarType and splits the bar length around it. For type 0 it builds a
' shouldered sleeve outline with four cross lines; for type 1 it builds a plain rectangle as high
' as the bar. Draw fills the three parts before the outlines are drawn.
Imports SellaVia.ViewGraphic
Imports HIT.Contract.Old

Imports System.Drawing.Drawing2D
Namespace Old
<Serializable>
Public Class TensionBarPlan
    Inherits SimpleTensionBarPlan

    Private sleeve As vp_Polygon 'Vierkantmuffe
    Private rightBar As vp_Rectangle  'äußere Kante rechte Seite

    Public Sub New(ByVal tensionBar As ITensionBar, ByVal viewPort As vp_Viewport)
        MyBase.New(tensionBar, viewPort)
    End Sub

    Protected Overrides Sub CreateBar(ByVal tensionBar As ITensionBar)
        Dim sleeveLength As Double = 210
        ' Example: l 1000 with type 0 gives pieces of 395 each, with the right one shifted by 605.
        ' That leaves a 210 gap for the sleeve, from x 395 to 605.
        If tensionBar.BarType = 1 Then sleeveLength = 280

        leftBar = New vp_Rectangle
        MyBase.Add(leftBar)
        leftBar.SetValueC(0, 0, (tensionBar.l - sleeveLength) / 2, tensionBar.ds)
        ' The clone keeps the left piece's size and position; only the Move places it after the
        ' sleeve.
        rightBar = leftBar.Clone
        MyBase.Add(rightBar)
        rightBar.Move((tensionBar.l + sleeveLength) / 2, 0)

        sleeve = New vp_Polygon
        MyBase.Add(sleeve)
        Select Case tensionBar.BarType
            Case 0
                'Muffe
                Dim sleeveShoulder As Double = 30
                Dim sklevleSecondRadius As Double = 20
                Dim sleeveThick As Double = 4
                Dim sleeveHeight As Double = 14
                ' With these values the overhang is 5 on each side. For length 210 the lower edge
                ' runs (0,0), (30,0), (50,5), (160,5), (180,0), (210,0), and the mirrored upper
                ' edge returns at heights 14 and 9, giving twelve points in all.
                Dim sleeveBarOver As Double = (sleeveHeight - sleeveThick) / 2
                sleeve.NewPoint(0, 0)
                sleeve.NewPoint(sleeveShoulder, 0)
                sleeve.NewPointDelta(sklevleSecondRadius, sleeveBarOver)
                ' The middle run is the sleeve length minus both shoulders and both tapers: 110
                ' for 210 and 180 for 280.
                sleeve.NewPointDelta(sleeveLength - 2 * (sleeveShoulder + sklevleSecondRadius), 0)
                sleeve.NewPointDelta(sklevleSecondRadius, -sleeveBarOver)
                sleeve.NewPointDelta(sleeveShoulder, 0)
                sleeve.NewPointDelta(0, sleeveHeight)
                sleeve.NewPointDelta(-sleeveShoulder, 0)
                sleeve.NewPointDelta(-sklevleSecondRadius, -sleeveBarOver)
                sleeve.NewPointDelta(-sleeveLength + 2 * (sleeveShoulder + sklevleSecondRadius), 0)
                sleeve.NewPointDelta(-sklevleSecondRadius, sleeveBarOver)
                sleeve.NewPointDelta(-sleeveShoulder, 0)
                ' This moves the sleeve into the gap and centres its height of 14 on the bar
                ' height ds.
                sleeve.Move((tensionBar.l - sleeveLength) / 2, -(sleeveHeight - tensionBar.ds) / 2)
                Dim l As New vp_Line()
                MyBase.Add(l)
                ' Point pairs 3–8, 4–7, 2–9 and 1–10 join the lower and upper outline at the taper
                ' and shoulder corners, at x 160, 180, 50 and 30 for length 210.
                l.SetValue(sleeve.Point(3), sleeve.Point(8))
                l = New vp_Line()
                MyBase.Add(l)
                l.SetValue(sleeve.Point(4), sleeve.Point(7))
                l = New vp_Line()
                MyBase.Add(l)
                l.SetValue(sleeve.Point(2), sleeve.Point(9))
                l = New vp_Line()
                MyBase.Add(l)
                l.SetValue(sleeve.Point(1), sleeve.Point(10))
            Case 1
                'Vierkant Holz
                sleeve.NewPoint(0, 0)
                sleeve.NewPointDelta(sleeveLength, 0)
                sleeve.NewPointDelta(0, tensionBar.ds)
                sleeve.NewPointDelta(-sleeveLength, 0)
                sleeve.Move((tensionBar.l - sleeveLength) / 2, 0)
            ' Other bar types leave the sleeve with no added points, and DrawBrush then skips it.
            Case Else
                Return
        End Select
    End Sub

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        DrawBrush(objG, leftBar, Color.Gray, Color.LightGray)
        DrawBrush(objG, sleeve, Color.RoyalBlue, Color.DeepSkyBlue)
        DrawBrush(objG, rightBar, Color.Gray, Color.LightGray)
        ' MyBase.Draw is SimpleTensionBarPlan.Draw, which fills leftBar once more and then draws
        ' the outlines.
        MyBase.Draw(objG)
    End Sub

End Class
End Namespace
