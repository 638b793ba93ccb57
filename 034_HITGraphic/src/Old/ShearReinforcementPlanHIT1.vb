' Draws a HIT1 shear bar in plan as three rectangles along X: grey outer sections and a blue
' middle section. The standard Init derives a length reduction from the bend geometry. It shortens
' both outer sections by that amount and lengthens the middle one by twice it, so the widths still
' sum to (l1 + lm + l2)·cos(Alfa1). The ALD and IQS6Typ1 overloads draw only the middle bar, with
' length l.
Imports SellaVia.ViewGraphic
Imports HIT.Contract.Old
Imports System.Math

Namespace Old
<Serializable>
Public Class ShearReinforcementPlanHIT1
    Inherits ShearReinforcementPlan

    Private leftBar As vp_Rectangle 'linker Abschnitt
    Private midBar As vp_Rectangle 'mittlerer Abschnitt
    Private rightBar As vp_Rectangle 'rechter Abschnitt

    Public Sub New(ByVal shearReinforcement As IShearReinforcementStandard, ByVal viewPort As vp_Viewport)
        MyBase.New(shearReinforcement, viewPort)
    End Sub

    Protected Overrides Sub Init(ByVal shearReinforcement As IShearReinforcementStandard)
        Dim reduction As Double
        Dim bendOffset As Double = 33
        With shearReinforcement
            ' Beta of 90 degrees is handled separately because its cosine is zero. That branch
            ' keeps only the arc length of radius dBR/2 over Alfa1 + Beta degrees; for example,
            ' dBR 20, Alfa1 0 and Beta 90 give 100 − 10·π/2 ≈ 84.29.
            If Abs(.Beta - 90) > 0.001 Then
                reduction = 100 - (((.lm - bendOffset) / 2 - .dBR / 2 * Sin(.Beta * PI / 180)) / Cos(.Beta * PI / 180) + PI * .dBR / 2 / 180 * (.Alfa1 + .Beta))
            Else
                reduction = 100 - PI * .dBR / 2 / 180 * (.Alfa1 + .Beta)
            End If
        End With
        leftBar = New vp_Rectangle()
        MyBase.Add(leftBar)
        midBar = New vp_Rectangle()
        MyBase.Add(midBar)
        rightBar = New vp_Rectangle()
        MyBase.Add(rightBar)
        leftBar.SetValue(0, 0, (shearReinforcement.l1 - reduction) * Cos(shearReinforcement.Alfa1 * PI / 180), shearReinforcement.ds)
        midBar.SetValue(0, 0, (shearReinforcement.lm + 2 * reduction) * Cos(shearReinforcement.Alfa1 * PI / 180), shearReinforcement.ds)
        ' Each section is shifted by the X of the previous section's Point(1), so the pieces
        ' follow one another along X.
        midBar.Move(leftBar.Point(1).X, 0)
        rightBar.SetValue(0, 0, (shearReinforcement.l2 - reduction) * Cos(shearReinforcement.Alfa1 * PI / 180), shearReinforcement.ds)
        rightBar.Move(midBar.Point(1).X, 0)
    End Sub

    Protected Overrides Sub Init(ByVal shearReinforcement As IShearReinforcementALD)
        ' The left and right bars are created but get no points and are not added. FillBrush
        ' therefore receives non-Nothing polygons, and these bars appear in no outline.
        leftBar = New vp_Rectangle()
        rightBar = New vp_Rectangle()
        midBar = New vp_Rectangle()
        MyBase.Add(midBar)
        midBar.SetValue(0, 0, shearReinforcement.l, shearReinforcement.ds)
    End Sub

    Protected Overrides Sub Init(ByVal shearReinforcement As IQS6Typ1)
        leftBar = New vp_Rectangle()
        rightBar = New vp_Rectangle()
        midBar = New vp_Rectangle()
        MyBase.Add(midBar)
        midBar.SetValue(0, 0, shearReinforcement.l, shearReinforcement.ds)
    End Sub

    ''' <summary>
    ''' This replaces the base fill entirely; the base Bar field stays unset in this class.
    ''' </summary>
    Protected Overrides Sub FillBrush(ByVal objG As System.Drawing.Graphics)
        DrawBrush(objG, leftBar, Color.Gray, Color.LightGray)
        DrawBrush(objG, midBar, Color.RoyalBlue, Color.DeepSkyBlue)
        DrawBrush(objG, rightBar, Color.Gray, Color.LightGray)
    End Sub

End Class
End Namespace
