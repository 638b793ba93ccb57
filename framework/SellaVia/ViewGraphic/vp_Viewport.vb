Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace ViewGraphic

    ''' <summary>
    ''' Maps world coordinates (y upwards) onto a drawing area (y downwards): scale, origin,
    ''' margins, zoom, units and fonts for texts and dimensions, and the mouse-over and click
    ''' handling of the objects drawn through it.
    ''' </summary>
    Public Class vp_Viewport
        Implements IMouseOverHandler, IMouseClickHandler

        ''' <summary>Length units; several spellings of one unit share a value.</summary>
        Public Enum eLongMeasure
            mm = 1
            Milimeter = 1
            eDecimeter = 3
            m = 4
        End Enum

        ''' <summary>How dimension texts are placed: along the line, always horizontal, or beside the line when they do not fit.</summary>
        Public Enum eTextPortrayal
            eSlash = 0
            AllwaysHorizontal = 1
            eOverflow = 2
        End Enum

        Private mArea As New RectangleF(0, 0, 400, 300)
        Private mMarginX As Single = 10
        Private mMarginY As Single = 10
        Private mScale As Double = 1
        Private mOriginX As Double
        Private mOriginY As Double
        Private mExtents As RectangleF
        Private mHasExtents As Boolean

        Private mPictureBox As PictureBox
        Private mBitmap As Bitmap
        Private ReadOnly mMouseOver As New List(Of IMouseOver)
        Private ReadOnly mMouseClick As New List(Of IMouseClick)
        Private ReadOnly mOverObservers As New List(Of IMouseOverObserver)
        Private ReadOnly mClickObservers As New List(Of IMouseClickObserver)
        Private mCurrent As IMouseOver
        Private mHighlighting As Boolean
        Private mZoomStart As Point?

        Public Property PrinterMeasure As eLongMeasure = eLongMeasure.m
        Public Property SecondaryLMeasure As eLongMeasure = eLongMeasure.m
        Public Property SecondaryLMeasure_Str As String = String.Empty
        Public Property DXFLayer As String = "0"
        Public Property TextPortrayal As eTextPortrayal = eTextPortrayal.eSlash
        ''' <summary>Converts a world length into the length shown in dimension texts.</summary>
        Public Property MeasurementConverter As Func(Of Double, Double)
        ''' <summary>Formats a converted length for dimension texts.</summary>
        Public Property FormatConverter As Func(Of Double, String)
        Public Property Font As Font = New Font("Arial", 8)
        Public Property ColorBlackWhite As Boolean
        Public Property OptimizedForFax As Boolean
        Public Property Enabled As Boolean = True
        ''' <summary>When set, the next drag with the left button zooms to the dragged window.</summary>
        Public Property ZoomWindow As Boolean

        ''' <summary>The picture drawn through this viewport (set by vp_Picture).</summary>
        Public Property Picture As vp_Picture
        Friend Property Printing As Boolean
        Friend MeasureDistance As vp_MeasureDistance

        ''' <summary>The mouse-over object under the mouse, or Nothing.</summary>
        Public ReadOnly Property CurrentMouseOver As IMouseOver
            Get
                Return mCurrent
            End Get
        End Property

        Public ReadOnly Property Self As vp_Viewport
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Pixels (or page units when printing) per world unit.</summary>
        Public ReadOnly Property Scale As Double
            Get
                Return mScale
            End Get
        End Property

        ''' <summary>The drawing area within the control or page.</summary>
        Public ReadOnly Property Area As RectangleF
            Get
                Return mArea
            End Get
        End Property

#Region "Transform"

        ''' <summary>World point to the 2D plane before scaling; the 3D viewport projects here.</summary>
        Protected Friend Overridable Function Project(p As vp_Point) As PointF
            Return New PointF(CSng(p.X), CSng(p.Y))
        End Function

        ''' <summary>Sets XDraw and YDraw of p from its world coordinates.</summary>
        Public Sub TransformPoint(p As vp_Point)
            Dim q = Project(p)
            p.XDraw = CSng(mArea.X + mMarginX + (q.X - mOriginX) * mScale)
            p.YDraw = CSng(mArea.Bottom - mMarginY - (q.Y - mOriginY) * mScale)
        End Sub

        ''' <summary>Screen position back to world coordinates (2D plane).</summary>
        Public Function ScreenToWorld(x As Single, y As Single) As vp_Point
            Return New vp_Point(mOriginX + (x - mArea.X - mMarginX) / mScale, mOriginY + (mArea.Bottom - mMarginY - y) / mScale)
        End Function

        ''' <summary>A world length in drawing units.</summary>
        Public Function ToScreen(length As Double) As Single
            Return CSng(length * mScale)
        End Function

        Public Sub SetMargin(x As Single, y As Single)
            mMarginX = x
            mMarginY = y
        End Sub

        ''' <summary>Sets the drawing area; with refresh the picture is fitted and redrawn.</summary>
        Public Sub Size(x As Single, y As Single, width As Single, height As Single, refresh As Boolean)
            mArea = New RectangleF(x, y, width, height)
            If refresh Then ZoomAll()
        End Sub

        ''' <summary>Area, margins, scale and origin, to be put back after printing.</summary>
        Friend Function SaveView() As Object()
            Return {mArea, mMarginX, mMarginY, mScale, mOriginX, mOriginY}
        End Function

        Friend Sub RestoreView(view As Object())
            mArea = CType(view(0), RectangleF)
            mMarginX = CSng(view(1)) : mMarginY = CSng(view(2))
            mScale = CDbl(view(3)) : mOriginX = CDbl(view(4)) : mOriginY = CDbl(view(5))
        End Sub

        ''' <summary>Forgets the extents collected by Union.</summary>
        Public Sub Reset()
            mHasExtents = False
            mExtents = RectangleF.Empty
        End Sub

        ''' <summary>Adds a world rectangle to the extents that SetScale fits.</summary>
        Public Sub Union(bounds As RectangleF)
            If mHasExtents Then
                Dim l = System.Math.Min(mExtents.Left, bounds.Left), b = System.Math.Min(mExtents.Top, bounds.Top)
                Dim r = System.Math.Max(mExtents.Right, bounds.Right), t = System.Math.Max(mExtents.Bottom, bounds.Bottom)
                mExtents = RectangleF.FromLTRB(l, b, r, t)
            Else
                mExtents = bounds
                mHasExtents = True
            End If
        End Sub

        Protected Overridable Function GetExtents() As RectangleF
            Return mExtents
        End Function

        ''' <summary>Fits the collected extents into the drawing area, keeping x and y at one scale.</summary>
        Public Sub SetScale()
            Fit(GetExtents())
        End Sub

        Private Sub Fit(e As RectangleF)
            Dim w = mArea.Width - 2 * mMarginX, h = mArea.Height - 2 * mMarginY
            If w <= 0 OrElse h <= 0 Then Exit Sub
            Dim sx = If(e.Width > 0, w / e.Width, Double.MaxValue)
            Dim sy = If(e.Height > 0, h / e.Height, Double.MaxValue)
            mScale = System.Math.Min(sx, sy)
            If mScale = Double.MaxValue Then mScale = 1
            mOriginX = e.X - (w / mScale - e.Width) / 2
            mOriginY = e.Y - (h / mScale - e.Height) / 2
        End Sub

        ''' <summary>Fits the whole picture into the view and redraws.</summary>
        Public Sub ZoomAll()
            If Picture IsNot Nothing Then Picture.Reset()
            SetScale()
            Refresh()
        End Sub

        Public Sub ZoomPlus()
            Zoom(1.25)
        End Sub

        Public Sub ZoomMinus()
            Zoom(0.8)
        End Sub

        ''' <summary>Zooms about the centre of the drawing area.</summary>
        Private Sub Zoom(factor As Double)
            Dim c = ScreenToWorld(mArea.X + mArea.Width / 2, mArea.Y + mArea.Height / 2)
            mScale *= factor
            Dim c2 = ScreenToWorld(mArea.X + mArea.Width / 2, mArea.Y + mArea.Height / 2)
            mOriginX += c.X - c2.X
            mOriginY += c.Y - c2.Y
            Refresh()
        End Sub

#End Region

#Region "Drawing"

        ''' <summary>Draws into the given PictureBox through the bitmap (created to the box size when Nothing).</summary>
        Public Sub SetPictureControls(pictureBox As PictureBox, bitmap As Bitmap)
            If mPictureBox IsNot Nothing Then
                RemoveHandler mPictureBox.MouseMove, AddressOf OnMouseMove
                RemoveHandler mPictureBox.MouseDown, AddressOf OnMouseDown
                RemoveHandler mPictureBox.MouseUp, AddressOf OnMouseUp
                RemoveHandler mPictureBox.MouseClick, AddressOf OnMouseClick
            End If
            mPictureBox = pictureBox
            mBitmap = bitmap
            If mPictureBox Is Nothing Then Exit Sub
            AddHandler mPictureBox.MouseMove, AddressOf OnMouseMove
            AddHandler mPictureBox.MouseDown, AddressOf OnMouseDown
            AddHandler mPictureBox.MouseUp, AddressOf OnMouseUp
            AddHandler mPictureBox.MouseClick, AddressOf OnMouseClick
        End Sub

        ''' <summary>Redraws the picture into the attached control.</summary>
        Public Sub Refresh()
            If mPictureBox Is Nothing OrElse Picture Is Nothing OrElse Not Enabled Then Exit Sub
            Dim w = System.Math.Max(1, mPictureBox.ClientSize.Width), h = System.Math.Max(1, mPictureBox.ClientSize.Height)
            If mBitmap Is Nothing OrElse mBitmap.Width < w OrElse mBitmap.Height < h Then
                mBitmap = New Bitmap(w, h)
            End If
            Using g = Graphics.FromImage(mBitmap)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.Clear(Picture.BackColor)
                Picture.Draw(g)
                ' An object may highlight itself by recolouring and calling Refresh: that redraw leaves this step out.
                If mCurrent IsNot Nothing AndAlso mCurrent.allowHightlighting AndAlso Not mHighlighting AndAlso PictureParts().Contains(mCurrent) Then
                    mHighlighting = True
                    Try
                        mCurrent.SetHightLighting(g, True)
                    Finally
                        mHighlighting = False
                    End Try
                End If
            End Using
            mPictureBox.Image = mBitmap
            mPictureBox.Invalidate()
        End Sub

        ''' <summary>Pen for a line: screen width in pixels, or printer width in millimetres when printing.</summary>
        Friend Function MakePen(g As Graphics, color As Color, width As vp_LineWidth) As Pen
            Dim w As Single
            If Printing Then
                w = MillimetreToPage(g, width.Printer)
            Else
                w = width.Screen
            End If
            Return New Pen(DrawColor(color), w)
        End Function

        Friend Shared Function MillimetreToPage(g As Graphics, mm As Single) As Single
            Select Case g.PageUnit
                Case GraphicsUnit.Millimeter : Return mm
                Case GraphicsUnit.Inch : Return mm / 25.4F
                Case GraphicsUnit.Point : Return mm / 25.4F * 72
                Case GraphicsUnit.Document : Return mm / 25.4F * 300
                Case GraphicsUnit.Pixel : Return mm / 25.4F * g.DpiX
                Case Else : Return mm / 25.4F * 100
            End Select
        End Function

        ''' <summary>The colour actually drawn: black for lines and texts in black-and-white mode.</summary>
        Friend Function DrawColor(c As Color) As Color
            If ColorBlackWhite AndAlso c.A > 0 Then Return Color.Black
            Return c
        End Function

        ''' <summary>The fill actually drawn: a grey of equal brightness in black-and-white mode, none for a fax.</summary>
        Friend Function FillColor(c As Color) As Color
            If (ColorBlackWhite OrElse OptimizedForFax) AndAlso c.A > 0 Then
                If OptimizedForFax Then Return Color.Transparent
                Dim v = CInt(c.R * 0.3 + c.G * 0.59 + c.B * 0.11)
                Return Color.FromArgb(c.A, v, v, v)
            End If
            Return c
        End Function

        ''' <summary>Millimetres per world unit for the PrinterMeasure: mm counts millimetres; eDecimeter (metres
        ''' written as decimals, as the plan's callers give them) and m count metres.</summary>
        Friend Shared Function UnitInMillimetre(unit As eLongMeasure) As Double
            Select Case unit
                Case eLongMeasure.mm : Return 1
                Case Else : Return 1000
            End Select
        End Function

        ''' <summary>Text of a world length as dimension texts show it.</summary>
        Public Function FormatLength(length As Double) As String
            Dim v = length
            If MeasurementConverter IsNot Nothing Then
                v = MeasurementConverter(length)
            Else
                v = length * UnitInMillimetre(PrinterMeasure) / UnitInMillimetre(SecondaryLMeasure)
            End If
            If FormatConverter IsNot Nothing Then Return FormatConverter(v)
            Return v.ToString("0.###")
        End Function

#End Region

#Region "Mouse"

        Public Sub Attach(observer As IMouseOverObserver) Implements IMouseOverHandler.Attach
            If Not mOverObservers.Contains(observer) Then mOverObservers.Add(observer)
        End Sub

        Public Sub Detach(observer As IMouseOverObserver) Implements IMouseOverHandler.Detach
            mOverObservers.Remove(observer)
        End Sub

        Private Sub AddOver(item As IMouseOver) Implements IMouseOverHandler.Add
            If Not mMouseOver.Contains(item) Then mMouseOver.Add(item)
        End Sub

        Private Sub RemoveOver(item As IMouseOver) Implements IMouseOverHandler.Remove
            mMouseOver.Remove(item)
            If mCurrent Is item Then mCurrent = Nothing
        End Sub

        Private Sub AttachClick(observer As IMouseClickObserver) Implements IMouseClickHandler.Attach
            If Not mClickObservers.Contains(observer) Then mClickObservers.Add(observer)
        End Sub

        Private Sub DetachClick(observer As IMouseClickObserver) Implements IMouseClickHandler.Detach
            mClickObservers.Remove(observer)
        End Sub

        Private Sub AddClick(item As IMouseClick) Implements IMouseClickHandler.Add
            If Not mMouseClick.Contains(item) Then mMouseClick.Add(item)
        End Sub

        Private Sub RemoveClick(item As IMouseClick) Implements IMouseClickHandler.Remove
            mMouseClick.Remove(item)
        End Sub

        ''' <summary>The picture drawn here and its parts at any depth. Parts a rebuilt picture dropped stay
        ''' registered through their allowMouseOver / allowMouseClick, but are not among these.</summary>
        Private Function PictureParts() As HashSet(Of Object)
            Dim parts As New HashSet(Of Object)
            Dim todo As New Stack(Of vp_ViewBase)
            If Picture IsNot Nothing Then todo.Push(Picture)
            Do While todo.Count > 0
                Dim item = todo.Pop()
                If item IsNot Nothing AndAlso parts.Add(item) AndAlso item.List IsNot Nothing Then item.List.ForEach(AddressOf todo.Push)
            Loop
            Return parts
        End Function

        ''' <summary>Finds the object of the picture under the mouse and tells the observers when it changed.</summary>
        Public Sub OnMouseMove(sender As Object, e As MouseEventArgs)
            If Not Enabled Then Exit Sub
            Dim found As IMouseOver = Nothing
            Dim parts = PictureParts()
            For Each item In mMouseOver.ToArray()
                If item.allowMouseOver AndAlso parts.Contains(item) AndAlso item.MouseOver(e) Then
                    found = item
                    Exit For
                End If
            Next
            If found IsNot mCurrent Then
                mCurrent = found
                Refresh()
                For Each o In mOverObservers.ToArray()
                    o.MouseOverChanged(Me, New MouseOverEventArgs(found))
                Next
            End If
        End Sub

        Private Sub OnMouseDown(sender As Object, e As MouseEventArgs)
            If ZoomWindow AndAlso e.Button = MouseButtons.Left Then mZoomStart = e.Location
        End Sub

        Private Sub OnMouseUp(sender As Object, e As MouseEventArgs)
            If Not mZoomStart.HasValue Then Exit Sub
            Dim a = ScreenToWorld(mZoomStart.Value.X, mZoomStart.Value.Y), b = ScreenToWorld(e.X, e.Y)
            mZoomStart = Nothing
            ZoomWindow = False
            Dim r = RectangleF.FromLTRB(CSng(System.Math.Min(a.X, b.X)), CSng(System.Math.Min(a.Y, b.Y)), CSng(System.Math.Max(a.X, b.X)), CSng(System.Math.Max(a.Y, b.Y)))
            If r.Width > 0 AndAlso r.Height > 0 Then
                Fit(r)
                Refresh()
            End If
        End Sub

        ''' <summary>Feeds a measuring in progress, or tells the click observers which object was clicked.</summary>
        Public Sub OnMouseClick(sender As Object, e As MouseEventArgs)
            If Not Enabled Then Exit Sub
            If MeasureDistance IsNot Nothing AndAlso MeasureDistance.Active Then
                MeasureDistance.Pick(ScreenToWorld(e.X, e.Y))
                Exit Sub
            End If
            Dim parts = PictureParts()
            For Each item In mMouseClick.ToArray()
                If item.allowMouseClick AndAlso parts.Contains(item) AndAlso item.MouseOver(e) Then
                    For Each o In mClickObservers.ToArray()
                        o.MouseClick(Me, New MouseClickEventArgs(item))
                    Next
                    Exit For
                End If
            Next
        End Sub

#End Region

    End Class

    ''' <summary>Viewport of a 3D picture: points are rotated about Rot3D.Center and projected by Projection.</summary>
    Public Class vp_Viewport3D
        Inherits vp_Viewport

        Public ReadOnly Property Projection As New vp_Projection
        Public ReadOnly Property Rot3D As New vp_Rotation3D

        Protected Friend Overrides Function Project(p As vp_Point) As PointF
            Return Projection.Project(Rot3D.Apply(p.X, p.Y, p.Z))
        End Function

        ''' <summary>The projected extents of every point in the picture.</summary>
        Protected Overrides Function GetExtents() As RectangleF
            If Picture Is Nothing Then Return MyBase.GetExtents()
            Dim first = True, l, b, r, t As Single
            For Each p In Picture.GetPoints()
                Dim q = Project(p)
                If first Then
                    l = q.X : r = q.X : b = q.Y : t = q.Y : first = False
                Else
                    l = System.Math.Min(l, q.X) : r = System.Math.Max(r, q.X) : b = System.Math.Min(b, q.Y) : t = System.Math.Max(t, q.Y)
                End If
            Next
            Return RectangleF.FromLTRB(l, b, r, t)
        End Function
    End Class

    ''' <summary>Rotation about the x and z axes through Center, angles in degrees.</summary>
    Public Class vp_Rotation3D
        Private mMatrix As Double(,) = {{1, 0, 0}, {0, 1, 0}, {0, 0, 1}}
        Public Property Center As New vp_Point

        Public Sub ResetRotation()
            mMatrix = {{1, 0, 0}, {0, 1, 0}, {0, 0, 1}}
        End Sub

        Public Sub RotX(angle As Double)
            Dim a = angle * System.Math.PI / 180, c = System.Math.Cos(a), s = System.Math.Sin(a)
            Multiply({{1, 0, 0}, {0, c, -s}, {0, s, c}})
        End Sub

        Public Sub RotZ(angle As Double)
            Dim a = angle * System.Math.PI / 180, c = System.Math.Cos(a), s = System.Math.Sin(a)
            Multiply({{c, -s, 0}, {s, c, 0}, {0, 0, 1}})
        End Sub

        Private Sub Multiply(m As Double(,))
            Dim r(2, 2) As Double
            For i = 0 To 2
                For j = 0 To 2
                    r(i, j) = m(i, 0) * mMatrix(0, j) + m(i, 1) * mMatrix(1, j) + m(i, 2) * mMatrix(2, j)
                Next
            Next
            mMatrix = r
        End Sub

        Friend Function Apply(x As Double, y As Double, z As Double) As Double()
            Dim dx = x - Center.X, dy = y - Center.Y, dz = z - Center.Z
            Return {mMatrix(0, 0) * dx + mMatrix(0, 1) * dy + mMatrix(0, 2) * dz + Center.X,
                    mMatrix(1, 0) * dx + mMatrix(1, 1) * dy + mMatrix(1, 2) * dz + Center.Y,
                    mMatrix(2, 0) * dx + mMatrix(2, 1) * dy + mMatrix(2, 2) * dz + Center.Z}
        End Function
    End Class

    ''' <summary>Central projection from an eye point onto the plane through the target, normal to the view.</summary>
    Public Class vp_Projection
        Private mEye As Double() = {0, 0, 1}
        Private mTarget As Double() = {0, 0, 0}

        ''' <summary>Sets the eye point (ex, ey, ez) and the target point (tx, ty, tz).</summary>
        Public Sub prstc_pt(ex As Double, ey As Double, ez As Double, tx As Double, ty As Double, tz As Double)
            mEye = {ex, ey, ez}
            mTarget = {tx, ty, tz}
        End Sub

        Friend Function Project(p As Double()) As PointF
            Dim v = {mEye(0) - mTarget(0), mEye(1) - mTarget(1), mEye(2) - mTarget(2)}
            Dim d = System.Math.Sqrt(v(0) ^ 2 + v(1) ^ 2 + v(2) ^ 2)
            If d = 0 Then Return New PointF(CSng(p(0)), CSng(p(1)))
            Dim w = {v(0) / d, v(1) / d, v(2) / d}
            ' u: horizontal screen axis, normal to the view and to z (x when looking along z).
            Dim u = {-w(1), w(0), 0.0}
            Dim lu = System.Math.Sqrt(u(0) ^ 2 + u(1) ^ 2)
            If lu < 0.000000001 Then u = {1.0, 0, 0} Else u = {u(0) / lu, u(1) / lu, 0}
            Dim vv = {w(1) * u(2) - w(2) * u(1), w(2) * u(0) - w(0) * u(2), w(0) * u(1) - w(1) * u(0)}
            Dim q = {p(0) - mTarget(0), p(1) - mTarget(1), p(2) - mTarget(2)}
            Dim xs = q(0) * u(0) + q(1) * u(1) + q(2) * u(2)
            Dim ys = q(0) * vv(0) + q(1) * vv(1) + q(2) * vv(2)
            Dim zs = q(0) * w(0) + q(1) * w(1) + q(2) * w(2)
            Dim f = If(d - zs > d * 0.01, d / (d - zs), 1.0)
            Return New PointF(CSng(xs * f), CSng(ys * f))
        End Function
    End Class

End Namespace
