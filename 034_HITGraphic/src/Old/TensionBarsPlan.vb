' Places several tension bars side by side in one picture, skipping entries whose dx is 0.01 or
' less. Each bar is built with or without a sleeve according to BarType, centred on the origin,
' passed to Drive with 90, and shifted along X by the running sum of dx. For example, dx 100 and
' 150 put the bars at 100 and 250.
Imports SellaVia.ViewGraphic
Imports HIT.Contract.Old

Namespace Old
<Serializable>
Public Class TensionBarsPlan
    Inherits TensionBarPlanBase

    Public Sub New(ByVal tensionBars As ITensionBars, ByVal viewPort As vp_Viewport)
        MyBase.New()

        Me.Viewport = viewPort
        Dim jump As Double = 0

        For i = 0 To tensionBars.BarList.Count - 1
            If tensionBars.BarList(i).dxPoint.dx > 0.01 Then
                Dim TensionBar As ITensionBar = tensionBars.BarList(i)
                Dim TensionBarGraph As SimpleTensionBarPlan
                Select Case TensionBar.BarType
                    Case 2
                        TensionBarGraph = New SimpleTensionBarPlan(TensionBar, viewPort)
                    Case Else
                        TensionBarGraph = New TensionBarPlan(TensionBar, viewPort)
                End Select
                TensionBarGraph.Move(-TensionBar.l / 2, -TensionBar.ds / 2)
                TensionBarGraph.Drive(New vp_Point(), 90)
                MyBase.Add(TensionBarGraph)
                ' Skipped bars do not add to the running offset.
                jump += TensionBar.dxPoint.dx
                TensionBarGraph.Move(jump, 0)
            End If
        Next
    End Sub

End Class
End Namespace
