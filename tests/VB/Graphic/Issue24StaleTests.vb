Imports System.Drawing
Imports System.Windows.Forms
Imports HIT.Contract
Imports HIT.Graphic
Imports HIT.Project
Imports Moq
Imports SellaVia.Common
Imports SellaVia.ViewGraphic

Namespace Graphic

    ''' <summary>The plan of 034's graphic window rebuilt for another geometry case, and the pointer on it.</summary>
    <Collection("HitData")>
    Public Class PlanRebuiltHoverTests

        <Fact>
        Public Sub WhatTheRebuiltPlanDroppedIsNotFoundUnderThePointer()
            Dim position = ProjectFileTests.NewPosition("I24S")
            Dim names As New Mock(Of ITVName)()
            names.Setup(Function(n) n.getName(It.IsAny(Of String)())).Returns(Function(n As String) n)
            names.Setup(Function(n) n.getIndex(It.IsAny(Of String)())).Returns(String.Empty)
            Dim selection As New Mock(Of IHitSelection)()
            selection.SetupGet(Function(s) s.LayingSelectionList).Returns(New List(Of ILayingSection))
            Dim container = New GraphicService().GetNewGraphicContainer()
            container.AddService(GetType(IViewController), New ViewController() With {.Model = position, .Enabled = True})
            container.AddService(GetType(IHitSelection), selection.Object)
            container.AddService(GetType(ICalculation), New Mock(Of ICalculation)().Object)
            container.AddService(GetType(IMessageSender), New Mock(Of IMessageSender)().Object)
            container.AddService(GetType(ITVName), names.Object)
            Dim graphic = DirectCast(container.GetService(GetType(GeoGraphic)), GeoGraphic)
            graphic.InitPrinting("Geometry")

            Using window = graphic.GraphicWindow
                window.Show()
                Application.DoEvents()
                Dim box = DirectCast(window.Controls.Find("ViewBox", True).Single(), PictureBox)
                Dim viewport = graphic.Picture.Viewport
                Dim plan = graphic.Picture.Collection.OfType(Of GeoPlan)().Single()
                Dim oldL = plan.Collection.OfType(Of vp_Dimensional_Line)().Single(Function(d) d.ID = "L")
                Dim line = oldL.Collection.OfType(Of vp_Line)().First()

                ' The user switches to Case 3: the plan is built anew.
                position.Geometry.GeometryCase = "Case3"
                Application.DoEvents()
                Dim parts = GraphicDataBaseTests.Descendants(graphic.Picture).ToList()
                Assert.DoesNotContain(oldL, parts)

                ' The pointer along the place of Case 2's length dimension.
                For Each f In {0.1, 0.3, 0.5, 0.7, 0.9}
                    Dim p As New vp_Point(line.StartPoint.X * (1 - f) + line.EndPoint.X * f, line.StartPoint.Y * (1 - f) + line.EndPoint.Y * f)
                    viewport.TransformPoint(p)
                    GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                        Invoke(box, {New MouseEventArgs(MouseButtons.None, 0, CInt(p.XDraw), CInt(p.YDraw), 0)})
                    Dim found = viewport.CurrentMouseOver
                    Assert.True(found Is Nothing OrElse parts.Contains(found), $"at {f}: a {found?.GetType().Name} '{found?.ID}' of the old plan")
                Next
            End Using
        End Sub

    End Class

End Namespace
