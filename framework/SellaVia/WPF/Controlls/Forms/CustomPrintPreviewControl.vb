Imports System.Drawing
Imports System.Windows.Forms

Namespace WPF.Controlls.Forms

    ''' <summary>
    ''' Shows page images, one page or two side by side from <see cref="StartPage"/>, scaled by
    ''' <see cref="ZoomMode"/> (or by <see cref="Zoom"/> in CustomZoom). While the pages are made,
    ''' StartWait shows a wait message in place of the pages.
    ''' </summary>
    Public Class CustomPrintPreviewControl
        Inherits ScrollableControl

        ''' <summary>
        ''' This is the margin in pixels around and between pages. OnPaint uses it for layout, and
        ''' GetScale subtracts the same gaps before fitting. For example, two pages leave 3 gaps, 30
        ''' px, out of the client width.
        ''' </summary>
        Private Const PageGap As Integer = 10
        ''' <summary>
        ''' This is never Nothing, because the setter replaces Nothing with an empty list. PageCount
        ''' and painting can therefore read it without checks.
        ''' </summary>
        Private m_pageImages As IList(Of Image) = New List(Of Image)
        Private m_startPage As Integer
        Private m_zoomMode As ZoomMode = ZoomMode.FullPage
        Private m_zoom As Double = 1
        Private m_waiting As Boolean
        ''' <summary>
        ''' This holds the count seen at the last check. Comparing against it means PageCountChanged
        ''' fires only on a real change, including edits made to the list itself that no setter
        ''' sees.
        ''' </summary>
        Private m_lastPageCount As Integer

        Public Event PageCountChanged As EventHandler
        Public Event StartPageChanged As EventHandler

        Public Sub New()
            DoubleBuffered = True
            ' Double buffering stops flicker. ResizeRedraw repaints the whole control on resize,
            ' which is needed because the fitted scale depends on the client size.
            ResizeRedraw = True
            BackColor = SystemColors.AppWorkspace
            ' OnPaint sets AutoScrollMinSize, so with AutoScroll on, pages larger than the window
            ' can be scrolled.
            AutoScroll = True
        End Sub

        ''' <summary>The pages; the list is read at each painting, so changes to it show after Refresh.</summary>
        Public Property PageImages As IList(Of Image)
            Get
                Return m_pageImages
            End Get
            Set(value As IList(Of Image))
                m_pageImages = If(value, New List(Of Image))
                ' A new list restarts at page 0. CheckPageCount then raises PageCountChanged if
                ' the count differs from the last one seen.
                m_startPage = 0
                Invalidate()
                CheckPageCount()
            End Set
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Return m_pageImages.Count
            End Get
        End Property

        ''' <summary>The first page shown, from 0; kept within the pages.</summary>
        Public Property StartPage As Integer
            Get
                Return m_startPage
            End Get
            Set(value As Integer)
                ' The value is clamped into 0..PageCount-1. With no pages, Min gives -1 and Max
                ' lifts it to 0; asking for 7 on 5 pages gives 4.
                value = System.Math.Max(0, System.Math.Min(value, PageCount - 1))
                If value <> m_startPage Then
                    m_startPage = value
                    ' Each new start page is shown from its top left corner.
                    AutoScrollPosition = Point.Empty
                    Invalidate()
                    RaiseEvent StartPageChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property ZoomMode As ZoomMode
            Get
                Return m_zoomMode
            End Get
            Set(value As ZoomMode)
                ' m_zoom is kept, so returning to CustomZoom later restores the last custom scale.
                m_zoomMode = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The scale of the pages; setting it switches to CustomZoom.</summary>
        Public Property Zoom As Double
            Get
                Return m_zoom
            End Get
            Set(value As Double)
                m_zoom = value
                m_zoomMode = ZoomMode.CustomZoom
                Invalidate()
            End Set
        End Property

        Public Sub StartWait()
            ' Until StopWait, OnPaint draws only a centred "..." and skips the pages.
            m_waiting = True
            Cursor = Cursors.WaitCursor
            Invalidate()
        End Sub

        Public Sub StopWait()
            m_waiting = False
            Cursor = Cursors.Default
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' This runs on every paint, so edits to the list behind PageImages, which raise
            ' nothing, still update the event and the start page.
            CheckPageCount()
            If m_waiting Then
                TextRenderer.DrawText(e.Graphics, "...", Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Return
            End If
            ' There is nothing to draw, and pages(0) below needs at least one page.
            If PageCount = 0 Then Return

            ' TwoPages takes the start page and the next one. On the last page Take yields just
            ' one, so the layout below handles one or two pages.
            Dim pages As List(Of Image) = m_pageImages.Skip(m_startPage).Take(If(m_zoomMode = ZoomMode.TwoPages, 2, 1)).ToList()
            ' The scale comes from the first page only and is applied to both, so pages of
            ' different sizes keep their relative size.
            Dim scale As Double = GetScale(pages(0).Size, pages.Count)
            Dim sizes = pages.Select(Function(p) New Size(CInt(p.Width * scale), CInt(p.Height * scale))).ToList()
            ' The content width is the page widths plus a gap before, between and after. The
            ' height is the tallest page plus a gap above and below. Two 200x300 pages give
            ' 430x320.
            Dim total As New Size(sizes.Sum(Function(s) s.Width) + PageGap * (sizes.Count + 1), sizes.Max(Function(s) s.Height) + 2 * PageGap)
            AutoScrollMinSize = total

            ' The content is centred when it fits and otherwise starts at PageGap. Adding
            ' AutoScrollPosition, which is zero or negative, shifts it by the scroll offset. With
            ' client width 600 and total 430, x is (600-430)\2+10 = 95.
            Dim x As Integer = System.Math.Max(PageGap, (ClientSize.Width - total.Width) \ 2 + PageGap) + AutoScrollPosition.X
            Dim y As Integer = System.Math.Max(PageGap, (ClientSize.Height - total.Height) \ 2 + PageGap) + AutoScrollPosition.Y
            For i As Integer = 0 To pages.Count - 1
                Dim bounds As New Rectangle(New Point(x, y), sizes(i))
                ' A gray shadow is drawn 3 px down and right, then a white sheet, so transparent
                ' parts of the image show white.
                e.Graphics.FillRectangle(Brushes.Gray, New Rectangle(bounds.X + 3, bounds.Y + 3, bounds.Width, bounds.Height))
                e.Graphics.FillRectangle(Brushes.White, bounds)
                e.Graphics.DrawImage(pages(i), bounds)
                x += bounds.Width + PageGap
            Next
        End Sub

        ' The scale that fits the pages to the mode: FullPage and TwoPages show them whole,
        ' PageWidth fits the width, ActualSize is 1 and CustomZoom is Zoom.
        Private Function GetScale(page As Size, count As Integer) As Double
            ' The fit-width scale is the client width less the gaps, divided by count page widths.
            ' Max(1, ...) keeps it positive when the window is narrower than the gaps. With client
            ' 600 and two 200 px pages this gives (600-30)/400 = 1.425.
            Dim width As Double = System.Math.Max(1, ClientSize.Width - PageGap * (count + 1)) / (page.Width * count)
            Dim height As Double = System.Math.Max(1, ClientSize.Height - 2 * PageGap) / page.Height
            Select Case m_zoomMode
                Case ZoomMode.PageWidth
                    Return width
                Case ZoomMode.ActualSize
                    Return 1
                Case ZoomMode.CustomZoom
                    Return m_zoom
                Case Else
                    ' FullPage and TwoPages take the smaller of the two scales, so the whole page
                    ' fits both ways.
                    Return System.Math.Min(width, height)
            End Select
        End Function

        Private Sub CheckPageCount()
            If m_lastPageCount <> PageCount Then
                m_lastPageCount = PageCount
                ' When the list shrank below the start page, this moves back to the last page (or
                ' 0) without raising StartPageChanged.
                If m_startPage >= PageCount Then m_startPage = System.Math.Max(0, PageCount - 1)
                RaiseEvent PageCountChanged(Me, EventArgs.Empty)
            End If
        End Sub

    End Class

End Namespace
