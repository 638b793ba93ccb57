Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports SellaVia.ViewGraphic

Public Class ViewGraphicTests

    ''' <summary>A 200 x 100 view without margins, holding a picture whose world extents are 10 x 5.</summary>
    Private Shared Function NewPicture() As vp_Picture
        Dim vp As New vp_Viewport()
        vp.SetMargin(0, 0)
        vp.Size(0, 0, 200, 100, False)
        Return New vp_Picture(vp)
    End Function

    <Fact>
    Public Sub LinePolygonAndText_AreDrawnWhereTheTransformPutsThem()
        Dim picture = NewPicture()
        Dim line As New vp_Line()
        picture.Add(line)
        ' The line runs corner to corner over the whole 10 x 5 world extent, so it passes through
        ' the centre of the view.
        line.SetValue(0, 0, 10, 5)
        Dim polygon As New vp_Polygon()
        picture.Add(polygon)
        ' NewPointDelta places each point relative to the one before it, which gives (6, 0), (10,
        ' 0), (10, 2) and (6, 2): a 4 x 2 box that holds (8, 1).
        polygon.NewPoint(6, 0) : polygon.NewPointDelta(4, 0) : polygon.NewPointDelta(0, 2) : polygon.NewPointDelta(-4, 0)
        polygon.FillColor = Color.Red
        Dim text As New vp_Text()
        picture.Add(text)
        ' At 20 pixels per unit, the insert point (1, 4) lands at x = 20 and y = 100 - 80 = 20.
        text.SetValue(1, 4, "XX", New Font(FontFamily.GenericSansSerif, 14))
        text.Color = Color.Lime
        text.VerticalAlignment = StringAlignment.Near

        picture.Reset()
        ' The expected pixels assume 20 pixels per world unit in both directions (200 / 10 across,
        ' 100 / 5 up), with world y = 0 on the bottom row. For example, (8, 1) gives x = 160 and y
        ' = 100 - 20 = 80.
        picture.Viewport.SetScale()
        Using bmp As New Bitmap(200, 100), g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            picture.Draw(g)

            ' World y runs up, screen y down: (5, 2.5) is the centre, (8, 1) lies in the red box.
            Dim middle As New vp_Point(5, 2.5), inBox As New vp_Point(8, 1)
            picture.Viewport.TransformPoint(middle)
            picture.Viewport.TransformPoint(inBox)
            Assert.Equal(New PointF(100, 50), New PointF(middle.XDraw, middle.YDraw))
            Assert.Equal(New PointF(160, 80), New PointF(inBox.XDraw, inBox.YDraw))
            ' The diagonal line crosses the centre pixel and is drawn in black.
            Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(100, 50).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(160, 80).ToArgb())
            ' The text hangs below and right of its insert point (20, 20).
            Dim ink = 0
            For x = 20 To 60
                For y = 20 To 45
                    Dim c = bmp.GetPixel(x, y)
                    ' Lime is (0, 255, 0). The loose bounds also count anti-aliased pixels at the
                    ' glyph edges, and more than ten such pixels are enough.
                    If c.G > 150 AndAlso c.R < 100 AndAlso c.B < 100 Then ink += 1
                Next
            Next
            Assert.True(ink > 10, "no text ink below right of the insert point")
            ' Pixel (150, 10) is world (7.5, 4.5). It lies above the diagonal (y = 3.75 there),
            ' above the box and right of the text, so only background shows.
            Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(150, 10).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub Bounds_OfACompositeAreTheUnionOfItsVisibleParts()
        Dim picture = NewPicture()
        Dim part As New vp_PartPicture()
        picture.Add(part)
        Dim line As New vp_Line()
        part.Add(line)
        line.SetValue(-1, 0, 2, 1)
        Dim inner As New vp_PartPicture()
        part.Add(inner)
        Dim circle As New vp_Circle()
        inner.Add(circle)
        circle.SetValue(5, 5, 1)
        Dim hidden As New vp_Rectangle()
        inner.Add(hidden)
        hidden.SetValue(100, 100, 120, 120)
        hidden.Visible = False

        picture.Reset()

        ' The part's bounds join the line's (-1, 0)-(2, 1) with the 4..6 square of the circle
        ' around (5, 5) with radius 1. The invisible rectangle at 100..120 adds nothing to either
        ' composite.
        Assert.Equal(RectangleF.FromLTRB(-1, 0, 6, 6), part.Bounds)
        Assert.Equal(RectangleF.FromLTRB(4, 4, 6, 6), inner.Bounds)
        ' Moving by (1, -1) shifts the whole union one unit right and one unit down.
        part.Move(1, -1)
        Assert.Equal(RectangleF.FromLTRB(0, -1, 7, 5), part.Bounds)
    End Sub

    <Fact>
    Public Sub DXF_HoldsTheEntitiesAtTheirWorldCoordinates()
        Dim picture = NewPicture()
        picture.Viewport.DXFLayer = "HIT"
        Dim line As New vp_Line()
        picture.Add(line)
        line.SetValue(1.5, 2, 3, 4)
        Dim circle As New vp_Circle()
        picture.Add(circle)
        circle.SetValue(5, 6, 1.25)
        Dim arc As New vp_Arc()
        picture.Add(arc)
        arc.SetValue(0, 0, 2, 0, 90)
        Dim text As New vp_Text()
        picture.Add(text)
        text.SetValue(7, 8, "A")
        Dim file = Path.GetTempFileName()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Try
            ' A decimal comma in the current culture must not reach the file.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            picture.DXF(file)
            Dim entities = ReadEntities(file)
            ' DXF group codes: 0 is the entity type, 8 the layer, 10/20 and 11/21 the x/y of the
            ' first and second point, 40 the radius, 50/51 the start and end angle, and 1 the
            ' text.
            Assert.Contains(entities, Function(e) e("0") = "LINE" AndAlso e("8") = "HIT" AndAlso e("10") = "1.5" AndAlso e("20") = "2.0" AndAlso e("11") = "3.0" AndAlso e("21") = "4.0")
            Assert.Contains(entities, Function(e) e("0") = "CIRCLE" AndAlso e("10") = "5.0" AndAlso e("20") = "6.0" AndAlso e("40") = "1.25")
            Assert.Contains(entities, Function(e) e("0") = "ARC" AndAlso e("40") = "2.0" AndAlso e("50") = "0.0" AndAlso e("51") = "90.0")
            Assert.Contains(entities, Function(e) e("0") = "TEXT" AndAlso e("1") = "A" AndAlso e("10") = "7.0" AndAlso e("20") = "8.0")
        Finally
            ' This runs in Finally, so a failing assertion doesn't leave the thread in German
            ' culture for later tests.
            Thread.CurrentThread.CurrentCulture = culture
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>The entities of a DXF file as group-code/value maps (first value per code).</summary>
    Private Shared Function ReadEntities(file As String) As List(Of Dictionary(Of String, String))
        Dim lines = IO.File.ReadAllLines(file)
        Dim result As New List(Of Dictionary(Of String, String))
        Dim current As Dictionary(Of String, String) = Nothing
        ' The file alternates code lines and value lines. Stepping by two and stopping at Length -
        ' 2 pairs them and drops an unpaired last line.
        For i = 0 To lines.Length - 2 Step 2
            Dim code = lines(i).Trim(), value = lines(i + 1).Trim()
            ' Each code 0 opens a new map, including section markers such as SECTION and EOF; the
            ' callers' predicates pass over those.
            If code = "0" Then
                current = New Dictionary(Of String, String)
                result.Add(current)
            End If
            ' Pairs before the first code 0 have no map and are dropped, and a code repeated
            ' within one entity keeps its first value.
            If current IsNot Nothing AndAlso Not current.ContainsKey(code) Then current(code) = value
        Next
        Return result
    End Function
End Class
