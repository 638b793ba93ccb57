Imports System.Drawing
Imports System.Windows.Forms
Imports HIT.Contract
Imports HIT.Graphic
Imports HIT.Project
Imports Moq
Imports SellaVia.Common
Imports SellaVia.ViewGraphic

Namespace Graphic

    ''' <summary>The pointer on an element of 034's plan, in the graphic's own window.</summary>
    <Collection("HitData")>
    Public Class PlanHighlightTests

        ''' <summary>Counts the picture's redraws and ends one that never stops.</summary>
        Private Class RedrawCounter
            Inherits vp_Line
            ''' <summary>
            ''' Number of Draw calls since the counter joined the picture; the override never calls
            ''' the base, so the counter adds no ink to the pixels the test samples.
            ''' </summary>
            Public Count As Integer
            Public Overrides Sub Draw(ByRef objG As Graphics)
                Count += 1
                ' From the eleventh draw on, the exception ends the test instead of leaving it
                ' running in an endless redraw loop.
                If Count > 10 Then Throw New InvalidOperationException("The picture is redrawn without end.")
            End Sub
        End Class

        ''' <summary>
        ''' OnMouseMove is protected on Control, so reflection calls it on the box itself; the point
        ''' is in box client pixels and needs no real cursor over the window.
        ''' </summary>
        Private Shared Sub MoveTo(box As PictureBox, p As Point)
            GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                Invoke(box, {New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0)})
        End Sub

        ''' <summary>034's graphic of the position as the graphic service builds it, drawing the selection.</summary>
        Private Shared Function NewGraphic(position As HitPosition, selection As IHitSelection, Optional calculation As ICalculation = Nothing) As GeoGraphic
            ' Each name maps to itself and every index is empty, so load labels need no database.
            Dim names As New Mock(Of ITVName)()
            names.Setup(Function(n) n.getName(It.IsAny(Of String)())).Returns(Function(n As String) n)
            names.Setup(Function(n) n.getIndex(It.IsAny(Of String)())).Returns(String.Empty)
            ' Each call builds a new container, so view controller, selection and graphic belong
            ' to one test alone.
            Dim container = New GraphicService().GetNewGraphicContainer()
            container.AddService(GetType(IViewController), New ViewController() With {.Model = position, .Enabled = True})
            container.AddService(GetType(IHitSelection), selection)
            ' With no calculation given, a bare mock is registered; it raises no events unless a
            ' test raises them.
            container.AddService(GetType(ICalculation), If(calculation, New Mock(Of ICalculation)().Object))
            container.AddService(GetType(IMessageSender), New Mock(Of IMessageSender)().Object)
            container.AddService(GetType(ITVName), names.Object)
            ' GeoGraphic is requested only after every service is registered, so any service it
            ' asks the container for is already present.
            Dim graphic = DirectCast(container.GetService(GetType(GeoGraphic)), GeoGraphic)
            graphic.InitPrinting("Geometry")
            Return graphic
        End Function

        ''' <summary>One laying section along the slab's bearing edge with one 1 m element, as the selection hands it over.</summary>
        Private Shared Function OneElementSelection() As Mock(Of IHitSelection)
            Dim element As New Mock(Of IHit2Element)()
            element.SetupGet(Function(e) e.Type).Returns("HIT-MVX 08")
            element.SetupGet(Function(e) e.MainType).Returns("BX")
            Dim selectable As New Mock(Of ISelectableHitElement(Of IHit2Element))()
            selectable.SetupGet(Function(s) s.Element).Returns(element.Object)
            ' The element is set on the generic and the non-generic ISelectableHitElement alike,
            ' so code reading either interface gets the same element.
            selectable.As(Of ISelectableHitElement)().SetupGet(Function(s) s.Element).Returns(element.Object)
            ' xEnd 1000 against a section from (0, 2000) to (3000, 2000) makes the element cover
            ' the first third of the section along x.
            selectable.SetupGet(Function(s) s.xEnd).Returns(1000.0)
            Dim section As New Mock(Of ILayingSection)()
            section.SetupGet(Function(l) l.StartPoint).Returns(New PointF(0, 2000))
            section.SetupGet(Function(l) l.EndPoint).Returns(New PointF(3000, 2000))
            section.SetupGet(Function(l) l.Direction).Returns("x")
            section.SetupGet(Function(l) l.ElementList).Returns(New List(Of ISelectableHitElement) From {selectable.Object})
            Dim selection As New Mock(Of IHitSelection)()
            selection.SetupGet(Function(s) s.LayingSelectionList).Returns(New List(Of ILayingSection) From {section.Object})
            ' An explicit empty list, so code walking the position elements finds nothing to draw.
            selection.SetupGet(Function(s) s.PosElementList).Returns(New List(Of IHitSumElements))
            Return selection
        End Function

        <Fact>
        Public Sub ThePointerOnAnElementDarkensItOnceAndLeavingRestoresIt()
            Dim selection = OneElementSelection()
            Dim graphic = NewGraphic(ProjectFileTests.NewPosition("H1"), selection.Object)
            ' Raising ElementChanged makes the graphic read the selection; Single then fails if
            ' the element was drawn not once but none or several times.
            selection.Raise(Sub(s) AddHandler s.ElementChanged, Nothing, New ElementChangedEventArg(0, 0))
            Dim rectangle = GraphicDataBaseTests.Descendants(graphic.Picture).OfType(Of RectangleElement)().Single()
            Dim fill = rectangle.FillColor

            Using window = graphic.GraphicWindow
                window.Show()
                Application.DoEvents()
                Dim box = DirectCast(window.Controls.Find("ViewBox", True).Single(), PictureBox)
                ' A point inside the element, clear of its position marking at the centre.
                Dim p = New vp_Point(rectangle.Point(0).X * 0.75 + rectangle.Point(2).X * 0.25, rectangle.Point(0).Y * 0.75 + rectangle.Point(2).Y * 0.25)
                ' TransformPoint fills XDraw and YDraw, the point's pixel position in the picture
                ' box.
                graphic.Picture.Viewport.TransformPoint(p)
                Dim onElement As New Point(CInt(p.XDraw), CInt(p.YDraw))
                Dim counter As New RedrawCounter()
                ' Added after the plan is built, the counter is drawn with each redraw of the
                ' picture.
                graphic.Picture.Add(counter)
                ' Evaluated at each call, so every reading sees the box's image after the latest
                ' move; it always samples the onElement pixel.
                Dim pixel = Function() DirectCast(box.Image, Bitmap).GetPixel(onElement.X, onElement.Y)

                ' The bottom-right corner is off the element, so the colour read at onElement
                ' after this move is the plain one.
                MoveTo(box, New Point(box.Width - 2, box.Height - 2))
                Dim normal = pixel()
                MoveTo(box, onElement)
                ' The viewport must report the rectangle itself, not one of its children, as the
                ' part under the pointer.
                Assert.Same(rectangle, graphic.Picture.Viewport.CurrentMouseOver)
                Dim lit = pixel()
                Assert.True(lit.GetBrightness() < normal.GetBrightness(), $"{lit} is not darker than {normal}")
                ' The pixel darkens while FillColor stays as it was, so the highlight lives in the
                ' drawing, not in the element's stored colour.
                Assert.Equal(fill, rectangle.FillColor)

                MoveTo(box, New Point(box.Width - 2, box.Height - 2))
                ' Leaving must give back exactly the first colour, not just a lighter one.
                Assert.Equal(normal, pixel())
            End Using
        End Sub

        ''' <summary>Two calculations in a row, with no clearing between, as a user who calculates again sees them.</summary>
        <Fact>
        Public Sub ASecondCalculationDrawsEachElementOfTheSelectionOnce()
            Dim selection = OneElementSelection()
            Dim calculation As New Mock(Of ICalculation)()
            Dim graphic = NewGraphic(ProjectFileTests.NewPosition("H3"), selection.Object, calculation.Object)

            ' Both raises see the same one-element selection; a rebuild that adds to the parts of
            ' the first, instead of replacing them, leaves two rectangles and fails Single.
            calculation.Raise(Sub(c) AddHandler c.Calculated, Nothing, EventArgs.Empty)
            calculation.Raise(Sub(c) AddHandler c.Calculated, Nothing, EventArgs.Empty)
            Assert.Single(GraphicDataBaseTests.Descendants(graphic.Picture).OfType(Of RectangleElement)())
        End Sub

        ''' <summary>The plan rebuilt for another geometry case, and the pointer where the old plan lay.</summary>
        <Fact>
        Public Sub WhatTheRebuiltPlanDroppedIsNotFoundUnderThePointer()
            Dim position = ProjectFileTests.NewPosition("H2")
            Dim selection As New Mock(Of IHitSelection)()
            ' With no laying sections the plan holds no elements, so only geometry parts can lie
            ' under the pointer.
            selection.SetupGet(Function(s) s.LayingSelectionList).Returns(New List(Of ILayingSection))
            Dim graphic = NewGraphic(position, selection.Object)

            Using window = graphic.GraphicWindow
                window.Show()
                Application.DoEvents()
                Dim box = DirectCast(window.Controls.Find("ViewBox", True).Single(), PictureBox)
                Dim viewport = graphic.Picture.Viewport
                Dim plan = graphic.Picture.Collection.OfType(Of GeoPlan)().Single()
                ' Case 2's length dimension, ID "L"; its first line marks on screen where the old
                ' plan lay.
                Dim oldL = plan.Collection.OfType(Of vp_Dimensional_Line)().Single(Function(d) d.ID = "L")
                Dim line = oldL.Collection.OfType(Of vp_Line)().First()

                ' The user switches to Case 3: the plan is built anew.
                position.Geometry.GeometryCase = "Case3"
                ' Pending window messages are processed, so any redraw queued by the case change
                ' runs before the parts are collected.
                Application.DoEvents()
                ' The whole tree after the rebuild; any part found under the pointer must be one
                ' of these.
                Dim parts = GraphicDataBaseTests.Descendants(graphic.Picture).ToList()
                Assert.DoesNotContain(oldL, parts)

                ' The pointer along the place of Case 2's length dimension.
                For Each f In {0.1, 0.3, 0.5, 0.7, 0.9}
                    ' Five points at 10 to 90 percent along the old line, each a linear mix of its
                    ' ends; f = 0.5 is the midpoint.
                    Dim p As New vp_Point(line.StartPoint.X * (1 - f) + line.EndPoint.X * f, line.StartPoint.Y * (1 - f) + line.EndPoint.Y * f)
                    viewport.TransformPoint(p)
                    MoveTo(box, New Point(CInt(p.XDraw), CInt(p.YDraw)))
                    Dim found = viewport.CurrentMouseOver
                    ' Finding nothing passes; a found part missing from the new tree means the
                    ' viewport still reports a part of the dropped plan.
                    Assert.True(found Is Nothing OrElse parts.Contains(found), $"at {f}: a {found?.GetType().Name} '{found?.ID}' of the old plan")
                Next
            End Using
        End Sub

    End Class

    ''' <summary>010's equilibrium dialog as the FEM view opens it, on the solved slab.</summary>
    <Collection("FEM")>
    Public Class EquilibriumDialogTests

        ''' <summary>
        ''' Counts pixels darker than brightness 0.5 in the control's own rendering; zero means the
        ''' label shows no text.
        ''' </summary>
        Private Shared Function Ink(label As Control) As Integer
            Using bmp As New Bitmap(label.Width, label.Height)
                label.DrawToBitmap(bmp, New Rectangle(0, 0, label.Width, label.Height))
                ' Index i walks the bitmap row by row: with a width of 100, i = 250 is x = 50, y =
                ' 2.
                Return Enumerable.Range(0, bmp.Width * bmp.Height).Count(Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width).GetBrightness() < 0.5)
            End Using
        End Function

        <Fact>
        Public Sub TheDialogShowsBothSumsOfEachLoadCase()
            ' The dialog reads the shared solved slab, the same one the bearing dialog test
            ' solves.
            FEM.FemTests.SolveSlab()
            Using dialog As New SellaVia.FEM.Windows.frmConditionOfEquilibrium()
                dialog.Show()
                ' Controls(name) looks only at the form's direct children, so these controls sit
                ' on the form itself.
                Dim list = DirectCast(dialog.Controls("ListBox1"), ListBox)
                ' Load case 1: 10 kN/m² on 8 m²; load case 2: 5 kN/m² upwards on 4 m².
                For Each c In {New With {.Index = 0, .Sum = 80.0}, New With {.Index = 1, .Sum = -20.0}}
                    ' Selecting a load case must set both labels; action and reaction show the
                    ' same sum, formatted N3 in the current culture, as in 80.000 kN.
                    list.SelectedIndex = c.Index
                    For Each name In {"SumActionLabel", "SumReactionLabel"}
                        Dim label = dialog.Controls(name)
                        Assert.Equal(String.Format("{0:N3} kN", c.Sum), label.Text)
                        Assert.True(Ink(label) > 0, name & " draws no text")
                    Next
                Next
            End Using
        End Sub

    End Class

End Namespace
