Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' Draws one line of text with markup for the printed pages. A tag has the form
''' &lt;/NAME/content/&gt;: BOT and TOP write the content lowered or raised in a smaller font,
''' BOLD, ITA and UNL bold, italic and underlined, SYM in symbols (a letter of the Symbol font such
''' as g for gamma, or #code such as #187 for approximately equal), COLOR+name in that colour, and
''' TAB (&lt;/TAB/n/&gt; or &lt;/TAB[n]/&gt;) goes on at n page units from the start of the line.
''' </summary>
Public Class FString

    Private Shared ReadOnly s_tag As New Regex("</\s*(\w+)(?:\+(\w+))?(?:\[([^\]]*)\])?\s*(?:/(.*?))??/>", RegexOptions.Singleline)
    Private Const Greek As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private Const GreekSymbols As String = "αβχδεφγηιϕκλμνοπθρστυϖωξψζΑΒΧΔΕΦΓΗΙϑΚΛΜΝΟΠΘΡΣΤΥςΩΞΨΖ"
    Private Shared ReadOnly s_symbolCodes As New Dictionary(Of Integer, Char) From {
        {94, "⊥"c}, {163, "≤"c}, {165, "∞"c}, {176, "°"c}, {177, "±"c}, {179, "≥"c}, {180, "×"c},
        {185, "≠"c}, {187, "≈"c}, {198, "∅"c}, {214, "√"c}, {215, "⋅"c}}

    ''' <summary>Where the line lies horizontally from the x given to Draw: Left starts there, Center is centred on it, Right ends there.</summary>
    Public Property HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left

    ''' <summary>Where the line lies vertically from the y given to Draw: Near below it, Center around it, Far above it.</summary>
    Public Property VerticalAlignment As StringAlignment = StringAlignment.Near

    ''' <summary>The width of the line drawn last, without its markup, in the units of its Graphics.</summary>
    Public ReadOnly Property TextWidth As Double

    Public Sub Draw(text As String, g As Graphics, font As Font, brush As Brush, x As Single, y As Single)
        Dim runs = Parse(If(text, String.Empty))
        ' Typographic, so runs join without padding; trailing spaces count, as a tag may follow them.
        Dim format = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
        format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
        ' The runs are measured first, then placed after the alignment is known. They are measured
        ' in pixels on a scratch page of g's resolution, as PageFrame.WidthOf does (libgdiplus
        ' measures in pixels whatever the page unit), and turned into g's page units.
        Dim position As Single = 0
        Dim placed As New List(Of Tuple(Of Run, Single, Font))
        Dim height As Single
        Using scratch As New Bitmap(1, 1)
            scratch.SetResolution(g.DpiX, g.DpiY)
            Using measure As Graphics = Graphics.FromImage(scratch)
                measure.PageUnit = GraphicsUnit.Pixel
                ' The pages are drawn in millimetres (PagePrintingBase.Draw), PageFrame measures in pixels.
                Dim toPage As Single = If(g.PageUnit = GraphicsUnit.Millimeter, 25.4F / g.DpiX, 1)
                height = font.GetHeight(measure) * toPage
                For Each run In runs
                    If run.Tab.HasValue Then
                        position = System.Math.Max(position, run.Tab.Value)
                        Continue For
                    End If
                    Dim runFont As New Font(font.FontFamily, If(run.Shift = 0, font.Size, font.Size * 0.7F), run.Style, font.Unit)
                    placed.Add(Tuple.Create(run, position, runFont))
                    position += measure.MeasureString(run.Text, runFont, PointF.Empty, format).Width * toPage
                Next
            End Using
        End Using
        _TextWidth = position

        Dim left As Single = x
        If HorizontalAlignment = HorizontalAlignment.Center Then left -= position / 2
        If HorizontalAlignment = HorizontalAlignment.Right Then left -= position
        Dim top As Single = y
        If VerticalAlignment = StringAlignment.Center Then top -= height / 2
        If VerticalAlignment = StringAlignment.Far Then top -= height

        For Each item In placed
            Dim run = item.Item1
            Dim runTop As Single = top + If(run.Shift > 0, height * 0.45F, 0) - If(run.Shift < 0, height * 0.1F, 0)
            Dim runBrush As Brush = If(run.Colour.HasValue, New SolidBrush(run.Colour.Value), brush)
            ' The run is placed by moving the origin, so it lands right in every page unit (libgdiplus
            ' takes DrawString's point in pixels whatever the page unit).
            Dim state = g.Save()
            g.TranslateTransform(left + item.Item2, runTop)
            g.DrawString(run.Text, item.Item3, runBrush, 0, 0, format)
            g.Restore(state)
            If runBrush IsNot brush Then runBrush.Dispose()
            item.Item3.Dispose()
        Next
        format.Dispose()
    End Sub

    Private Class Run
        Public Text As String = String.Empty
        Public Style As FontStyle = FontStyle.Regular
        ' 1 lowered (BOT), -1 raised (TOP).
        Public Shift As Integer
        Public Colour As Color?
        Public Tab As Single?
    End Class

    Private Shared Function Parse(text As String) As List(Of Run)
        Dim runs As New List(Of Run)
        Dim index As Integer = 0
        For Each tag As Match In s_tag.Matches(text)
            If tag.Index > index Then runs.Add(New Run With {.Text = text.Substring(index, tag.Index - index)})
            index = tag.Index + tag.Length
            Dim content As String = tag.Groups(4).Value
            Dim run As New Run With {.Text = content}
            Select Case tag.Groups(1).Value.ToUpperInvariant()
                Case "BOT" : run.Shift = 1
                Case "TOP" : run.Shift = -1
                Case "BOLD" : run.Style = FontStyle.Bold
                Case "ITA" : run.Style = FontStyle.Italic
                Case "UNL" : run.Style = FontStyle.Underline
                Case "SYM" : run.Text = Symbols(content)
                Case "COLOR" : run.Colour = Color.FromName(tag.Groups(2).Value)
                Case "TAB"
                    Dim tabStop As Single
                    Dim value As String = If(tag.Groups(3).Success, tag.Groups(3).Value, content)
                    If Single.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, tabStop) OrElse
                       Single.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, tabStop) Then run.Tab = tabStop
                    run.Text = String.Empty
            End Select
            runs.Add(run)
        Next
        If index < text.Length Then runs.Add(New Run With {.Text = text.Substring(index)})
        Return runs
    End Function

    ' The Symbol font's letters as Greek letters, and "#code" as the character of that code in it.
    Private Shared Function Symbols(content As String) As String
        If content.StartsWith("#") Then
            Dim code As Integer
            Dim symbol As Char
            If Integer.TryParse(content.Substring(1), code) AndAlso s_symbolCodes.TryGetValue(code, symbol) Then Return symbol
            Return content
        End If
        Return New String(content.Select(Function(c)
                                             Dim letter As Integer = Greek.IndexOf(c)
                                             If letter >= 0 Then Return GreekSymbols(letter)
                                             Dim symbol As Char
                                             If s_symbolCodes.TryGetValue(AscW(c), symbol) Then Return symbol
                                             Return c
                                         End Function).ToArray())
    End Function

End Class
