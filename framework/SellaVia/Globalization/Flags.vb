Imports System.Drawing

Namespace Globalization

    ''' <summary>Draws the national flags of the countries the program is sold in.</summary>
    Friend Module Flags

        ' Flags of three (or two) stripes: True = horizontal stripes, False = vertical ones.
        Private ReadOnly s_stripes As New Dictionary(Of String, Tuple(Of Boolean, Color()))(StringComparer.OrdinalIgnoreCase) From {
            {"DE", Tuple.Create(True, {Color.Black, Color.Red, Color.Gold})},
            {"AT", Tuple.Create(True, {Color.Red, Color.White, Color.Red})},
            {"NL", Tuple.Create(True, {Color.Red, Color.White, Color.Blue})},
            {"PL", Tuple.Create(True, {Color.White, Color.Red})},
            {"RU", Tuple.Create(True, {Color.White, Color.Blue, Color.Red})},
            {"HU", Tuple.Create(True, {Color.Red, Color.White, Color.Green})},
            {"FR", Tuple.Create(False, {Color.Blue, Color.White, Color.Red})},
            {"IT", Tuple.Create(False, {Color.Green, Color.White, Color.Red})},
            {"BE", Tuple.Create(False, {Color.Black, Color.Gold, Color.Red})}}

        ''' <summary>The flag of the country with the two-letter code <paramref name="region"/>, or Nothing when it is not drawn here.</summary>
        Public Function Draw(region As String, width As Integer, height As Integer) As Image
            ' The caller owns the returned bitmap; it is disposed here only when the region has no
            ' drawing.
            Dim flag As New Bitmap(width, height)
            Using g = Graphics.FromImage(flag)
                Dim stripes As Tuple(Of Boolean, Color()) = Nothing
                ' The stripe table is looked up first and ignores case; a region not in it falls
                ' through to the Select Case. A null region throws here, because a dictionary
                ' refuses a null key.
                If s_stripes.TryGetValue(region, stripes) Then
                    DrawStripes(g, width, height, stripes.Item1, stripes.Item2)
                    ' Returning inside the Using still disposes g before the caller gets the
                    ' bitmap.
                    Return flag
                End If
                Select Case region.ToUpperInvariant()
                    Case "CH"
                        g.Clear(Color.Red)
                        ' The vertical bar is centred (0.42 + 0.16 / 2 = 0.5). At 16 x 11 it
                        ' starts at x 6.72 and is 2.56 wide, while the horizontal bar starts at y
                        ' 4.62 and is 1.76 high.
                        g.FillRectangle(Brushes.White, width * 0.42F, height * 0.2F, width * 0.16F, height * 0.6F)
                        g.FillRectangle(Brushes.White, width * 0.3F, height * 0.42F, width * 0.4F, height * 0.16F)
                    Case "CZ"
                        DrawStripes(g, width, height, True, {Color.White, Color.Red})
                        ' The triangle runs from both left corners to the centre, over the two
                        ' stripes drawn just before.
                        g.FillPolygon(Brushes.RoyalBlue, {New PointF(0, 0), New PointF(width / 2.0F, height / 2.0F), New PointF(0, height)})
                    Case "SE"
                        g.Clear(Color.RoyalBlue)
                        ' The cross lies off centre: the vertical bar spans 30 to 44 percent of
                        ' the width, and the horizontal bar 40 to 60 percent of the height.
                        g.FillRectangle(Brushes.Gold, width * 0.3F, 0, width * 0.14F, height)
                        g.FillRectangle(Brushes.Gold, 0, height * 0.4F, width, height * 0.2F)
                    Case "GB"
                        g.Clear(Color.Navy)
                        ' Pen widths follow the height; at 11 pixels the white diagonals are 2.2
                        ' wide and the red ones 1.1, drawn on top of the white.
                        Using white As New Pen(Color.White, height / 5.0F), red As New Pen(Color.Red, height / 10.0F)
                            g.DrawLine(white, 0, 0, width, height)
                            g.DrawLine(white, 0, height, width, 0)
                            g.DrawLine(red, 0, 0, width, height)
                            g.DrawLine(red, 0, height, width, 0)
                        End Using
                        ' The straight cross comes after the diagonals so it covers them, white
                        ' first and then the narrower red.
                        g.FillRectangle(Brushes.White, width * 0.4F, 0, width * 0.2F, height)
                        g.FillRectangle(Brushes.White, 0, height * 0.35F, width, height * 0.3F)
                        g.FillRectangle(Brushes.Red, width * 0.44F, 0, width * 0.12F, height)
                        g.FillRectangle(Brushes.Red, 0, height * 0.4F, width, height * 0.2F)
                    Case "US"
                        For i As Integer = 0 To 12
                            ' Thirteen stripes, red for even i. Each is one pixel taller than
                            ' height / 13 so rounding leaves no gap; at height 11 each is about
                            ' 0.85 + 1 high.
                            g.FillRectangle(If(i Mod 2 = 0, Brushes.Red, Brushes.White), 0, CSng(i * height / 13), width, CSng(height / 13) + 1)
                        Next
                        ' The blue canton is 40 percent wide and covers the top seven stripes.
                        g.FillRectangle(Brushes.Navy, 0, 0, width * 0.4F, height * 7 / 13.0F)
                    Case Else
                        ' A region with no drawing frees the bitmap before returning Nothing.
                        flag.Dispose()
                        Return Nothing
                End Select
            End Using
            Return flag
        End Function

        Private Sub DrawStripes(g As Graphics, width As Integer, height As Integer, horizontal As Boolean, colours As Color())
            For i As Integer = 0 To colours.Length - 1
                Using brush As New SolidBrush(colours(i))
                    If horizontal Then
                        ' VB's / divides in floating point. With three colours at height 11, the
                        ' tops are 0, 3.67 and 7.33, each 4.67 high, so neighbouring stripes
                        ' overlap by one pixel and the last is clipped at the edge.
                        g.FillRectangle(brush, 0, CSng(i * height / colours.Length), width, CSng(height / colours.Length) + 1)
                    Else
                        g.FillRectangle(brush, CSng(i * width / colours.Length), 0, CSng(width / colours.Length) + 1, height)
                    End If
                End Using
            Next
        End Sub

    End Module

End Namespace
