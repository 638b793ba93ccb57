Imports System.Drawing
Imports System.IO
Imports HIT.Contract
Imports HIT.Graphic
Imports HIT.Project
Imports Moq
Imports SellaVia.Common
Imports SellaVia.Measurement

Namespace Graphic

    ''' <summary>
    ''' 034's 2D graphic as the program gets it: from a container of the graphic service (under the
    ''' application's services), on the position its view controller holds.
    ''' </summary>
    <Collection("HitData")>
    Public Class GeoGraphicTests

        ''' <summary>
        ''' A graphic container with a view controller of its own (enabled, as in the running
        ''' program) and its own selection, calculation and message sender, so the graphic stays
        ''' apart from the application's. The load labels take their names from 025's ITVName,
        ''' which reads the design code's database; here a name stands for itself.
        ''' </summary>
        Private Shared Function NewContainer(position As HitPosition) As ComponentModel.Design.IServiceContainer
            Dim container = New GraphicService().GetNewGraphicContainer()
            container.AddService(GetType(IViewController), New ViewController() With {.Model = position, .Enabled = True})
            container.AddService(GetType(IHitSelection), New Mock(Of IHitSelection)().Object)
            container.AddService(GetType(ICalculation), New Mock(Of ICalculation)().Object)
            container.AddService(GetType(IMessageSender), New Mock(Of IMessageSender)().Object)
            Dim names As New Mock(Of ITVName)()
            names.Setup(Function(n) n.getName(It.IsAny(Of String)())).Returns(Function(n As String) n)
            names.Setup(Function(n) n.getIndex(It.IsAny(Of String)())).Returns(String.Empty)
            container.AddService(GetType(ITVName), names.Object)
            Return container
        End Function

        Private Shared Function GraphicOf(position As HitPosition) As GeoGraphic
            Dim graphic = DirectCast(NewContainer(position).GetService(GetType(GeoGraphic)), GeoGraphic)
            graphic.InitPrinting("Geometry")
            Return graphic
        End Function

        Private Shared Function InkColumns(bmp As Bitmap, fromX As Integer, toX As Integer) As Integer
            Dim ink = 0
            For x = fromX To toX - 1
                For y = 0 To bmp.Height - 1
                    If bmp.GetPixel(x, y).ToArgb() <> Color.White.ToArgb() Then ink += 1 : Exit For
                Next
            Next
            Return ink
        End Function

        ''' <summary>The vertices (x, y) of the first polyline of a DXF file: the slab outline.</summary>
        Private Shared Function SlabOutline(file As String) As List(Of PointF)
            Dim lines = IO.File.ReadAllLines(file)
            Dim first = Array.IndexOf(lines, "POLYLINE")
            Dim points As New List(Of PointF)
            For i = first To Array.IndexOf(lines, "SEQEND", first)
                If lines(i) <> "VERTEX" Then Continue For
                Dim x = Array.IndexOf(lines, "10", i), y = Array.IndexOf(lines, "20", i)
                points.Add(New PointF(Single.Parse(lines(x + 1), Globalization.CultureInfo.InvariantCulture),
                                      Single.Parse(lines(y + 1), Globalization.CultureInfo.InvariantCulture)))
            Next
            Return points
        End Function

        <Fact>
        Public Sub GeoGraphicDrawsThePlanAndTheCutOfTheSlab()
            Dim graphic = GraphicOf(ProjectFileTests.NewPosition("G1"))
            Dim parts = graphic.Picture.Collection
            Dim plan = parts.OfType(Of GeoPlan)().Single()
            Dim cut = parts.OfType(Of GeoCutCollection)().Single()
            ' The default Case2 slab is 3.0 m wide (B) and 2.0 m long (L); the plan holds it with
            ' its dimension lines, and the cut stands to its right.
            Assert.InRange(plan.Bounds.Left, -0.5F, 0.0F)
            Assert.InRange(plan.Bounds.Right, 3.0F, 3.5F)
            Assert.True(plan.Bounds.Height >= 2.0F)
            Assert.True(cut.Bounds.Left > 3.0F AndAlso cut.Bounds.Width > 0)
            Using bmp = graphic.Picture.ToBitmap(400, 300)
                Dim planRight = CInt(400 * (plan.Bounds.Right - graphic.Picture.Bounds.Left) / graphic.Picture.Bounds.Width)
                Assert.True(InkColumns(bmp, 0, planRight) > planRight / 2)
                Assert.True(InkColumns(bmp, planRight + 5, 400) > 50)
            End Using
        End Sub

        <Fact>
        Public Sub DxfHoldsTheSlabOutlineAndFollowsAChangedWidth()
            Dim position = ProjectFileTests.NewPosition("G2")
            Dim graphic = GraphicOf(position)
            Dim file = Path.GetTempFileName()
            Try
                graphic.Picture.DXF(file)
                Assert.Equal({New PointF(0, 0), New PointF(3, 0), New PointF(3, 2), New PointF(0, 2)}, SlabOutline(file))
                ' A width entered in the model redraws the plan.
                position.Geometry.GetComponentObject(Of Case2SlabGeometrie)().B(Linear.cm) = 250
                graphic.Picture.DXF(file)
                Assert.Equal({New PointF(0, 0), New PointF(2.5F, 0), New PointF(2.5F, 2), New PointF(0, 2)}, SlabOutline(file))
            Finally
                IO.File.Delete(file)
            End Try
        End Sub

        <Fact>
        Public Sub GraphicContainerHoldsOneGraphicAndItsWindow()
            Dim position = ProjectFileTests.NewPosition("G3")
            Dim container = NewContainer(position)
            Dim graphic = DirectCast(container.GetService(GetType(GeoGraphic)), GeoGraphic)
            Assert.Same(graphic, container.GetService(GetType(GeoGraphic)))
            Assert.NotSame(graphic, NewContainer(position).GetService(GetType(GeoGraphic)))
            Assert.IsType(Of DxfExportController)(container.GetService(GetType(DxfExportController)))
            Using window = DirectCast(graphic.GraphicWindow, frmViewEdit)
                Assert.Same(graphic.Picture, window.Picture)
                Assert.Equal("Grafik", window.Text)
            End Using
        End Sub
    End Class

End Namespace
