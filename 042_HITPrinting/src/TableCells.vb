' Table cells that each paint one rectangle of a printed table: every Draw override first runs the
' BaseCell drawing, then adds its own text or lines inside the given RectangleF. ValueCell centers
' plain text with GDI+ DrawString. FormatCell and InsulatingWidthInCell place text through
' SellaVia.FString at anchor points they compute. ColumnSpan2Cell splits the rectangle into halves
' for up to four labels. EFrameCell is a flag set that ValueCell and ColumnSpan2Cell fill with all
' four sides through the inherited FrameCell member.
Option Strict On
Imports System.Drawing
''' <summary>
''' Each side is its own bit, so sides combine with Or; all four together give 15, and none gives 0.
''' </summary>
<Flags>
Enum EFrameCell
    none = 0
    left = 1
    right = 2
    top = 4
    bottom = 8
End Enum
''' <summary>
''' Centers its text both ways in rect; Nothing or empty text leaves only what the base draw
''' produced.
''' </summary>
Friend Class ValueCell
    Inherits BaseCell
    Sub New(ByVal text As String, ByVal font As Font)
        Me.Text = text
        Me.Font = font
        Me.Format = New StringFormat()
        Me.Format.LineAlignment = StringAlignment.Center
        Me.Format.Alignment = StringAlignment.Center
        ' All four sides are requested, unless the caller changes FrameCell afterwards.
        FrameCell = EFrameCell.left Or EFrameCell.right Or EFrameCell.top Or EFrameCell.bottom
    End Sub
    Public Property Text As String
    Public Property Font As Font
    Public Property Format As StringFormat
    Public Overrides Sub Draw(g As Graphics, rect As RectangleF)
        MyBase.Draw(g, rect)

        If Not String.IsNullOrEmpty(Text) Then

            g.DrawString(Text, Font, Brushes.Black, rect, Format)

        End If
    End Sub
End Class
''' <summary>
''' Places text itself from Format and draws it through FString instead of letting GDI+ lay it out;
''' unlike ValueCell, it does not set FrameCell.
''' </summary>
Friend Class FormatCell
    Inherits BaseCell
    Sub New(ByVal text As String, ByVal font As Font)
        Me.Text = text
        Me.Font = font
        Me.Format = New StringFormat()
        Me.Format.LineAlignment = StringAlignment.Center
        Me.Format.Alignment = StringAlignment.Center


    End Sub
    ''' <summary>
    ''' Draw and MeasureString use this one instance, and MeasureString reads its TextWidth after a
    ''' throwaway draw.
    ''' </summary>
    Private _fString As New SellaVia.FString
    Public Property Text As String
    Public Property Font As Font
    Public Property Format As StringFormat
    Private _ptf As PointF = New PointF(0, 0)
    Public Overrides Sub Draw(g As Graphics, rect As RectangleF)
        MyBase.Draw(g, rect)

        If Not String.IsNullOrEmpty(Text) Then

            ' The width comes from FString rather than GDI+, so the horizontal placement below
            ' matches what FString draws.
            Dim sizef = MeasureString(g, Text, Font)
            _fString.VerticalAlignment = Format.LineAlignment
            Dim kx As Single = 0
            Dim ky As Single = 0

            ' Example: rect.X 10, width 100 and text width 40 give kx 10 for Near, 40 for Center
            ' and 70 for Far.
            Select Case Format.Alignment
                Case StringAlignment.Near
                    kx = rect.X
                Case StringAlignment.Center
                    kx = rect.X + (rect.Width - sizef.Width) / 2
                Case StringAlignment.Far
                    kx = rect.X + rect.Width - sizef.Width

            End Select
            ' ky is the top, the midpoint nudged up half a unit, or the bottom of rect, from the
            ' same LineAlignment copied into the FString; Top 20 and Bottom 40 with Center give
            ' 29.5.
            Select Case Format.LineAlignment
                Case StringAlignment.Near
                    ky = rect.Top
                Case StringAlignment.Center
                    ky = (rect.Bottom + rect.Top) / 2 - 0.5F
                Case StringAlignment.Far
                    ky = rect.Bottom

            End Select
            _fString.Draw(Text, g, Font, Brushes.Black, kx, ky)

        End If
    End Sub
    Private Function GetPurText(text As String) As String
        Dim vec = System.Text.RegularExpressions.Regex.Matches(text, "</ *\w*(\+\w*)? */?(( *[^/]* *))?/>")
        For Each v As System.Text.RegularExpressions.Match In vec
            Dim w As String
            Dim u As String
            w = v.Value
            u = v.Groups(2).Value
            If System.Text.RegularExpressions.Regex.IsMatch(u, "\#\d*") Then
                u = "a"
            End If
            If w.Contains("TAB") OrElse w.Contains("COLOR") Then u = ""
            text = text.Replace(w, u)

        Next
        Return text

    End Function


    ''' <summary>
    ''' The height comes from GDI+ measuring at the zero origin _ptf with Format. The width is
    ''' replaced by FString's TextWidth after drawing the text onto a 1x1 bitmap, so nothing reaches
    ''' g.
    ''' </summary>
    Public Function MeasureString(ByVal g As Graphics, ByVal text As String, ByVal font As Font) As SizeF
        Dim sizef = g.MeasureString(text, font, _ptf, Format)
        Using image As New Bitmap(1, 1)
            ' At g's resolution, as FString measures for the resolution it draws at.
            image.SetResolution(g.DpiX, g.DpiY)
            ' The temporary Graphics copies PageUnit and PageScale so TextWidth is in g's units;
            ' it is disposed before the bitmap leaves the Using block.
            Dim tmpG = Graphics.FromImage(image)
            tmpG.PageUnit = g.PageUnit
            tmpG.PageScale = g.PageScale
            _fString.Draw(text, tmpG, font, Brushes.Black, 0, 0)
            tmpG.Dispose()
        End Using
        sizef.Width = CSng(_fString.TextWidth)
        Return sizef
    End Function
End Class


''' <summary>
''' Splits rect into top and bottom halves and into left and right halves, with one optional label
''' per half; a Nothing or empty text is skipped.
''' </summary>
Friend Class ColumnSpan2Cell
    Inherits BaseCell
    Sub New(ByVal font As Font,
            ByVal topText As String,
            ByVal bottomText As String,
            ByVal rightText As String,
            ByVal leftText As String)
        Me.Font = font
        Me.LeftFormat = New StringFormat()
        Me.LeftFormat.LineAlignment = StringAlignment.Far
        Me.LeftFormat.Alignment = StringAlignment.Near

        Me.RightFormat = New StringFormat()
        Me.RightFormat.LineAlignment = StringAlignment.Far
        Me.RightFormat.Alignment = StringAlignment.Far

        Me.TopFormat = New StringFormat()
        Me.TopFormat.LineAlignment = StringAlignment.Near
        Me.TopFormat.Alignment = StringAlignment.Center

        Me.MidFormat = New StringFormat()
        Me.MidFormat.LineAlignment = StringAlignment.Center
        Me.MidFormat.Alignment = StringAlignment.Center

        Me.BottomFormat = New StringFormat()
        Me.BottomFormat.LineAlignment = StringAlignment.Far
        Me.BottomFormat.Alignment = StringAlignment.Center


        Me.TopText = topText
        Me.LeftText = leftText
        Me.RightText = rightText
        Me.BottomText = bottomText
        FrameCell = EFrameCell.left Or EFrameCell.right Or EFrameCell.top Or EFrameCell.bottom
    End Sub
    Private Property LeftFormat As StringFormat
    Private Property RightFormat As StringFormat
    Private Property MidFormat As StringFormat
    Private Property TopFormat As StringFormat
    Private Property BottomFormat As StringFormat
    Public Property Font As Font
    Public Property TopText As String
    Public Property LeftText As String
    Public Property RightText As String

    Public Property BottomText As String
    Public Property MidLineVisible As Boolean = True

    Public Overrides Sub Draw(g As Graphics, rect As RectangleF)
        MyBase.Draw(g, rect)
        ' A one-unit inset keeps text off the frame and the midline: with rect.Y 0 and height 20,
        ' the top band spans Y 1 to 9 and the bottom band Y 11 to 19.
        Dim gap = 1

        Dim prect = New RectangleF(rect.X, rect.Y + gap, rect.Width, rect.Height / 2 - gap * 2)
        If Not String.IsNullOrEmpty(TopText) Then


            g.DrawString(TopText, Font, Brushes.Black, prect, MidFormat)


        End If
        prect = New RectangleF(rect.X, rect.Y + rect.Height / 2 + gap, rect.Width, rect.Height / 2 - gap * 2)
        If Not String.IsNullOrEmpty(BottomText) Then


            g.DrawString(BottomText, Font, Brushes.Black, prect, MidFormat)


        End If
        ' The side halves span the full height, and LeftFormat and RightFormat align to the
        ' bottom, so side texts sit at the cell's lower edge.
        prect = New RectangleF(rect.X + gap, rect.Y, rect.Width / 2 - gap * 2, rect.Height)
        If Not String.IsNullOrEmpty(LeftText) Then


            g.DrawString(LeftText, Font, Brushes.Black, prect, LeftFormat)


        End If
        prect = New RectangleF(rect.X + rect.Width / 2 + gap, rect.Y, rect.Width / 2 - gap * 2, rect.Height)
        If Not String.IsNullOrEmpty(RightText) Then
            ' Text holding markup of the form </.../.../> goes through FString; other text is
            ' right-aligned by GDI+.
            If Not System.Text.RegularExpressions.Regex.IsMatch(Me.RightText, "</.*/.*/>") Then
                g.DrawString(RightText, Font, Brushes.Black, prect, RightFormat)

            Else
                Dim fs = New SellaVia.FString()
                Dim ts = GetPurText(RightText)
                ' FString takes a left x, so right alignment is done by hand: the half's right
                ' edge minus the width of the markup-stripped text. Example: rect.X 0 and width
                ' 100 give a half from 51 to 99; a stripped width of 20 starts the text at 79, one
                ' third down the cell.
                fs.Draw(RightText, g, Font, Brushes.Black, prect.X + prect.Width - g.MeasureString(ts, Font).Width, prect.Y + prect.Height / 3)
            End If

        End If
        If MidLineVisible Then
            Using pen As New Pen(Brushes.Black, 0.25F)
                ' This line at half height separates the top and bottom texts; setting
                ' MidLineVisible to False omits it.
                g.DrawLine(pen, rect.X, rect.Y + rect.Height / 2, rect.X + rect.Width, rect.Y + rect.Height / 2)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Replaces each &lt;/NAME/content/&gt; tag by its content and drops any tag containing TAB,
    ''' giving text to measure; for example a&lt;/X/b/&gt;c becomes abc.
    ''' </summary>
    Private Function GetPurText(text As String) As String
        Dim vec = System.Text.RegularExpressions.Regex.Matches(text, "</ *\w* */( *[^/]* *)/>")
        For Each v As System.Text.RegularExpressions.Match In vec
            Dim w As String
            Dim u As String
            w = v.Value
            u = v.Groups(1).Value
            If w.Contains("TAB") Then u = ""
            text = text.Replace(w, u)

        Next
        Return text

    End Function
End Class
''' <summary>
''' Draws a fixed two-row header: the insulating-width caption with the millimetre symbol, anchored
''' at the center and a quarter of the height, and ten value columns in the bottom half.
''' </summary>
Friend Class InsulatingWidthInCell
    Inherits BaseCell
    Sub New(font As Font)
        Me.Font = font
    End Sub
    Public Property Font As Font
    Public Overrides Sub Draw(g As Graphics, rect As RectangleF)
        MyBase.Draw(g, rect)
        Dim fs = New SellaVia.FString
        fs.HorizontalAlignment = HorizontalAlignment.Center
        fs.VerticalAlignment = StringAlignment.Center
        Dim str = $"{My.Resources.SpecificPrintingRes.InsulatingWidthIn} [{SellaVia.Measurement.Linear.mm.Symbol}]"
        Dim x = rect.X + rect.Width / 2
        Dim y = rect.Y + rect.Height / 4
        fs.Draw(str, g, Font, Brushes.Black, x, y)
        y = rect.Y + rect.Height - rect.Height / 4

        ' Labels run from 120 to 300 in steps of 20, each at its column's center: i 1 puts 120 at
        ' one twentieth of the width, and i 10 puts 300 at nineteen twentieths.
        For i = 1 To 10
            x = CSng(rect.X + rect.Width / 10 * (i - 0.5))
            fs.Draw($"{100 + i * 20}", g, Font, Brushes.Black, x, y)
        Next
        Using pen As New Pen(Color.Black, 0.25F)
            y = rect.Y + rect.Height / 2
            ' Nine dividers at the tenth boundaries run from the half-height line to the bottom,
            ' leaving the caption row undivided.
            For i = 1 To 9
                x = CSng(rect.X + rect.Width / 10 * i)
                g.DrawLine(pen, x, y, x, rect.Bottom)

            Next
            g.DrawLine(pen, rect.X, y, rect.X + rect.Width, y)
        End Using
    End Sub
End Class
