Imports System.Drawing
Imports System.Windows.Forms

Namespace ViewGraphic

    ''' <summary>
    ''' Base of dimensions and load symbols: a composite of lines and a text that can be hovered,
    ''' clicked and edited. Setting allowMouseOver / allowMouseClick registers it with the viewport.
    ''' </summary>
    Public MustInherit Class vp_DimensionalObject
        Inherits vp_PartPicture
        Implements IEditable, IMouseClick

        ''' <summary>Where the text sits on the line; several spellings share a value.</summary>
        Public Enum DL_TextAlign
            ''' <summary>
            ''' Several names share one value, so each spelling compares equal to the others: a text
            ''' align stored as center or DL_MIDDLE still matches eCenter, and left or DL_LEFT still
            ''' takes the eLeft branch of vp_Dimensional_Line.Rebuild.
            ''' </summary>
            eCenter = 0
            center = 0
            DL_MIDDLE = 0
            eLeft = 1
            left = 1
            DL_LEFT = 1
        End Enum

        ''' <summary>Text along the line, always horizontal, or beside the line when it does not fit.</summary>
        Public Enum eTextPortrayal
            ''' <summary>
            ''' The numbers matter: the vp_Dimensional_Line constructor converts the viewport's
            ''' TextPortrayal value to this enum by number, so 0, 1 and 2 must keep these meanings.
            ''' </summary>
            eSlash = 0
            AllwaysHorizontal = 1
            eOverflow = 2
        End Enum

        ''' <summary>
        ''' Colour and width are read by AddLine at build time, so a change reaches the drawn parts
        ''' only through a Rebuild.
        ''' </summary>
        Private mLineColor As Color = Color.Black
        Private mLineWidth As New vp_LineWidth
        Private mAllowMouseOver As Boolean
        Private mAllowMouseClick As Boolean

        Public Sub New()
        End Sub

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
        End Sub

        Public Property ID As String Implements IMouseOver.ID
        Public Property allowEdit As Boolean Implements IEditable.allowEdit
        Public Property allowHightlighting As Boolean = True Implements IMouseOver.allowHightlighting

        ''' <summary>
        ''' The interface's Tag is mapped onto the inherited Tag, so code reaching this object
        ''' through IMouseOver and code using the object directly read and write one value.
        ''' </summary>
        Private Property TagOfMouseOver As Object Implements IMouseOver.Tag
            Get
                Return Tag
            End Get
            Set(value As Object)
                Tag = value
            End Set
        End Property

        Public Property LineColor As Color
            Get
                Return mLineColor
            End Get
            Set(value As Color)
                mLineColor = value
                ' Rebuild recreates the parts, so the new colour reaches every line and text built
                ' from mLineColor.
                Rebuild()
            End Set
        End Property

        Public Property LineWidth As vp_LineWidth
            Get
                Return mLineWidth
            End Get
            Set(value As vp_LineWidth)
                mLineWidth = value
                Rebuild()
            End Set
        End Property

        Public Property allowMouseOver As Boolean Implements IMouseOver.allowMouseOver
            Get
                Return mAllowMouseOver
            End Get
            Set(value As Boolean)
                ' Returning on an unchanged value keeps the object from being added to the handler
                ' twice or removed when it was never added.
                If mAllowMouseOver = value Then Exit Property
                mAllowMouseOver = value
                ' Without a viewport only the flag changes; no handler Add or Remove call is made
                ' here.
                If Viewport Is Nothing Then Exit Property
                ' The viewport is converted to the handler interface; if it does not implement it,
                ' the conversion throws at run time.
                Dim h As IMouseOverHandler = Viewport
                If value Then h.Add(Me) Else h.Remove(Me)
            End Set
        End Property

        Public Property allowMouseClick As Boolean Implements IMouseClick.allowMouseClick
            Get
                Return mAllowMouseClick
            End Get
            Set(value As Boolean)
                If mAllowMouseClick = value Then Exit Property
                mAllowMouseClick = value
                If Viewport Is Nothing Then Exit Property
                Dim h As IMouseClickHandler = Viewport
                If value Then h.Add(Me) Else h.Remove(Me)
            End Set
        End Property

        Public Sub SetLineWidth(screen As Single, printer As Single)
            LineWidth = New vp_LineWidth(screen, printer)
        End Sub

        ''' <summary>Builds the parts from the stored values with the current colour and width.</summary>
        Protected MustOverride Sub Rebuild()

        ''' <summary>Applies colour and width to a line part and adds it.</summary>
        Protected Function AddLine(part As VP_LineBase) As VP_LineBase
            ' Every line part gets the object's current colour and width, which is how
            ' SetHightLighting's temporary values reach the parts.
            part.LineColor = mLineColor
            part.LineWidth = mLineWidth
            Add(part)
            Return part
        End Function

        Public Function MouseOver(e As MouseEventArgs) As Boolean Implements IMouseOver.MouseOver
            ' Only visible line parts are tested; the text part is added with Add, not as a line,
            ' so hovering over the text alone returns False.
            If Not Visible OrElse Viewport Is Nothing Then Return False
            For Each item In Collection
                If TypeOf item Is VP_LineBase AndAlso item.Visible AndAlso CType(item, VP_LineBase).IsMouseOver(e) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Draws the object darker and twice as wide, or normally.</summary>
        Public Sub SetHightLighting(g As Graphics, hightLighting As Boolean) Implements IMouseOver.SetHightLighting
            ' Without highlighting the parts are drawn as they are, with no rebuild.
            If Not hightLighting Then
                Draw(g)
                Exit Sub
            End If
            ' The fields are swapped directly rather than through LineColor and LineWidth, whose
            ' setters would each trigger an extra Rebuild.
            Dim oldColor = mLineColor, oldWidth = mLineWidth
            ' Each channel is cut to 90 percent, e.g. a red of 200 becomes 180; black stays black.
            mLineColor = Color.FromArgb(CInt(oldColor.R * 0.9), CInt(oldColor.G * 0.9), CInt(oldColor.B * 0.9))
            ' The width is doubled with vp_LineWidth's multiplication operator.
            mLineWidth = oldWidth * 2
            Rebuild()
            Draw(g)
            mLineColor = oldColor
            mLineWidth = oldWidth
            ' The second Rebuild restores the parts to the normal colour and width, so later plain
            ' draws and hit tests see the unhighlighted object.
            Rebuild()
        End Sub
    End Class

    ''' <summary>A dimension between two points: the line, end marks and the text plus the formatted length.</summary>
    Public Class vp_Dimensional_Line
        Inherits vp_DimensionalObject

        Private mP1 As New vp_Point
        Private mP2 As New vp_Point
        Private mText As String = String.Empty
        Private mAlign As DL_TextAlign = DL_TextAlign.eCenter
        Private mTextPortrayal As eTextPortrayal
        Private mLeftOpen, mRightOpen As Boolean

        ''' <summary>Space a dimension line takes, in world units, when lines are stacked.</summary>
        Public Property Height As Double = 0.25

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
            ' Without a viewport the portrayal stays at its default, eSlash.
            If viewport IsNot Nothing Then mTextPortrayal = CType(viewport.TextPortrayal, eTextPortrayal)
        End Sub

        Public Property TextPortrayal As eTextPortrayal
            Get
                Return mTextPortrayal
            End Get
            Set(value As eTextPortrayal)
                mTextPortrayal = value
                Rebuild()
            End Set
        End Property

        ''' <summary>Without the end mark at the start point.</summary>
        Public Property LeftOpen As Boolean
            Get
                Return mLeftOpen
            End Get
            Set(value As Boolean)
                mLeftOpen = value
                Rebuild()
            End Set
        End Property

        ''' <summary>Without the end mark at the end point.</summary>
        Public Property RightOpen As Boolean
            Get
                Return mRightOpen
            End Get
            Set(value As Boolean)
                mRightOpen = value
                Rebuild()
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                ' The length is computed from the points on each read, so it always matches the
                ' current points and feeds the text in Rebuild.
                Return Geo.Distance(mP1, mP2)
            End Get
        End Property

        Public Sub SetValue(x1 As Double, y1 As Double, x2 As Double, y2 As Double, text As String)
            ' This overload centres the text.
            SetValue(x1, y1, x2, y2, text, DL_TextAlign.eCenter)
        End Sub

        Public Sub SetValue(x1 As Double, y1 As Double, x2 As Double, y2 As Double, text As String, align As DL_TextAlign)
            ' New point objects replace the old ones, so points held elsewhere are not changed by
            ' later moves of this object.
            mP1 = New vp_Point(x1, y1)
            mP2 = New vp_Point(x2, y2)
            mText = text
            mAlign = align
            Rebuild()
        End Sub

        Protected Overrides Sub Rebuild()
            ' Clearing first keeps repeated rebuilds from piling up parts; with no viewport the
            ' object is left empty and its bounds are not recomputed.
            Collection.Clear()
            If Viewport Is Nothing Then Exit Sub
            Dim l = Length
            Dim line As New vp_Line(Viewport)
            line.SetValue(mP1, mP2)
            AddLine(line)
            ' End marks: slashes at 45 degrees, a tenth of the stacking height long.
            Dim a = System.Math.Atan2(mP2.Y - mP1.Y, mP2.X - mP1.X)
            ' With the default Height of 0.25, s is 0.05 and each mark reaches 0.05 on either side
            ' of its point, so it is 0.1 long.
            Dim s = Height / 5
            ' An open end is replaced by Nothing in the array and skipped, so LeftOpen or
            ' RightOpen remove both the slash and the cross stroke at that end.
            For Each p In {If(mLeftOpen, Nothing, mP1), If(mRightOpen, Nothing, mP2)}
                If p Is Nothing Then Continue For
                Dim tick As New vp_Line(Viewport)
                ' The slash runs through the end point at 45 degrees to the line.
                tick.SetValue(p.X - s * System.Math.Cos(a + System.Math.PI / 4), p.Y - s * System.Math.Sin(a + System.Math.PI / 4),
                              p.X + s * System.Math.Cos(a + System.Math.PI / 4), p.Y + s * System.Math.Sin(a + System.Math.PI / 4))
                AddLine(tick)
                Dim ext As New vp_Line(Viewport)
                ' The second stroke stands at 90 degrees to the line and marks the end as an
                ' extension line.
                ext.SetValue(p.X - s * System.Math.Cos(a + System.Math.PI / 2), p.Y - s * System.Math.Sin(a + System.Math.PI / 2),
                             p.X + s * System.Math.Cos(a + System.Math.PI / 2), p.Y + s * System.Math.Sin(a + System.Math.PI / 2))
                AddLine(ext)
            Next
            Dim text As New vp_Text(Viewport)
            ' The text takes LineColor, so it is also darkened while SetHightLighting has swapped
            ' the colour.
            text.Color = LineColor
            text.VerticalAlignment = StringAlignment.Far
            Dim angle = a
            ' Texts are kept readable: never upside down.
            If angle > System.Math.PI / 2 + 0.000001 OrElse angle < -System.Math.PI / 2 + 0.000001 Then angle += System.Math.PI
            ' Horizontal portrayal overrides the readable angle, so the text lies flat whatever
            ' the line's direction.
            If mTextPortrayal = eTextPortrayal.AllwaysHorizontal Then angle = 0
            text.Angle = angle
            ' Left alignment wins over every portrayal: the text starts at the first point.
            If mAlign = DL_TextAlign.eLeft Then
                text.HorizontalAlignment = StringAlignment.Near
                text.SetValue(mP1.X, mP1.Y, mText & Viewport.FormatLength(l))
            ElseIf mTextPortrayal = eTextPortrayal.eOverflow AndAlso l < Height Then
                ' Too short for the text: it is written beside the end point.
                text.HorizontalAlignment = StringAlignment.Near
                text.SetValue(mP2.X + s * System.Math.Cos(a), mP2.Y + s * System.Math.Sin(a), mText & Viewport.FormatLength(l))
            Else
                text.HorizontalAlignment = StringAlignment.Center
                ' The label is the caller's text followed by the viewport's formatting of the
                ' length, centred on the midpoint.
                text.SetValue((mP1.X + mP2.X) / 2, (mP1.Y + mP2.Y) / 2, mText & Viewport.FormatLength(l))
            End If
            Add(text)
            ' Bounds are recomputed only after all parts exist, so they cover the line, the marks
            ' and the text.
            SetBounds()
        End Sub

        Public Overrides Sub Move(dx As Double, dy As Double)
            ' The stored points move with the parts, so a later Rebuild draws the object where it
            ' was moved to.
            Geo.Move(mP1, dx, dy)
            Geo.Move(mP2, dx, dy)
            MyBase.Move(dx, dy)
        End Sub

        Public Overrides Function Clone() As vp_ViewBase
            ' The copy gets point objects of its own, separate from this instance's points.
            Dim c = CType(MyBase.Clone(), vp_Dimensional_Line)
            c.mP1 = mP1.Clone()
            c.mP2 = mP2.Clone()
            Return c
        End Function

        Public Overrides Sub Drive(DrivePoint As vp_Point, Angle As Double)
            ' Both points are turned about DrivePoint by Angle degrees and the parts rebuilt from
            ' them, instead of turning the parts.
            Geo.DrivePoint_DEG(mP1, DrivePoint, Angle)
            Geo.DrivePoint_DEG(mP2, DrivePoint, Angle)
            Rebuild()
        End Sub

        Public Overrides Sub Mirror(BasisPoint As vp_Point, Angle As Double)
            Geo.Mirror(mP1, BasisPoint, Angle)
            Geo.Mirror(mP2, BasisPoint, Angle)
            Rebuild()
        End Sub

        Public Overrides Sub Scaling(sx As Double, sy As Double)
            ' Scaling is about the origin, e.g. (2, 3) with sx = 2 and sy = 1 becomes (4, 3);
            ' Height is not scaled, so end marks keep their size.
            mP1 = New vp_Point(mP1.X * sx, mP1.Y * sy)
            mP2 = New vp_Point(mP2.X * sx, mP2.Y * sy)
            Rebuild()
        End Sub
    End Class

    ''' <summary>Base of the load symbols: an insert point, a text part and MoveTo that shifts all.</summary>
    Public MustInherit Class vp_LoadSymbol
        Inherits vp_DimensionalObject

        ''' <summary>
        ''' The insert point; the subclasses build their parts relative to it and MoveTo uses it as
        ''' the reference.
        ''' </summary>
        Protected mX, mY As Double
        Public ReadOnly Property Text As vp_Text

        Protected Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
            ' One text part is made here and reused: each Rebuild clears the collection and
            ' AddText adds this same instance again.
            Text = New vp_Text(viewport)
        End Sub

        ''' <summary>A deep copy whose Text is the copy's own text part.</summary>
        Public Overrides Function Clone() As vp_ViewBase
            Dim c = CType(MyBase.Clone(), vp_LoadSymbol)
            ' The copy's Text must be the part at the same index in the copy's collection,
            ' otherwise moving the copy would move a text it does not draw; when Text is not in
            ' the collection, as with a hidden vp_Arrow or a vp_PolygonArrow, a separate copy is
            ' used.
            Dim i = Collection.IndexOf(Text)
            c._Text = If(i >= 0, CType(c.Collection(i), vp_Text), CType(Text.Clone(), vp_Text))
            Return c
        End Function

        ''' <summary>Moves the insert point to (x, y).</summary>
        Public Overrides Sub MoveTo(x As Double, y As Double)
            ' Example: with the insert point at (1, 1), MoveTo(4, 2) moves by (3, 1).
            Move(x - mX, y - mY)
        End Sub

        Public Overrides Sub Move(dx As Double, dy As Double)
            ' The insert point moves together with the parts, so a following Rebuild starts from
            ' the new position.
            mX += dx
            mY += dy
            MyBase.Move(dx, dy)
        End Sub

        Protected Sub AddText(x As Double, y As Double, value As String)
            ' The colour is refreshed on each call, because the same text instance outlives colour
            ' changes.
            Text.Color = LineColor
            Text.SetValue(x, y, value)
            Add(Text)
        End Sub

        ''' <summary>
        ''' The head is three points with the tip in the middle; the arms lie size away from the tip
        ''' at angle plus and minus 0.4 radians, so angle points from the tip back toward the arms
        ''' and the head points the opposite way.
        ''' </summary>
        Protected Function Arrow(tipX As Double, tipY As Double, angle As Double, size As Double) As VP_LineBase
            Dim head As New vp_PolyLine(Viewport)
            head.NewPoint(tipX + size * System.Math.Cos(angle + 0.4), tipY + size * System.Math.Sin(angle + 0.4))
            head.NewPoint(tipX, tipY)
            head.NewPoint(tipX + size * System.Math.Cos(angle - 0.4), tipY + size * System.Math.Sin(angle - 0.4))
            ' Going through AddLine gives the head the current colour and width and adds it to the
            ' parts.
            Return AddLine(head)
        End Function
    End Class

    ''' <summary>A distributed line load: a band over the length whose ends are as high as the values, with arrows and a text.</summary>
    Public Class vp_LineLoad
        Inherits vp_LoadSymbol

        Private mLength, mHeight, mAngle, mQ1, mQ2 As Double
        Private mValue As String = String.Empty

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
        End Sub

        ''' <summary>Band from (x, y) over length, turned by angle degrees; the larger value is height high.</summary>
        Public Sub SetValue(x As Double, y As Double, length As Double, height As Double, angle As Double, text As String, q1 As Double, q2 As Double)
            mX = x : mY = y : mLength = length : mHeight = height : mAngle = angle
            mValue = text : mQ1 = q1 : mQ2 = q2
            Rebuild()
        End Sub

        Protected Overrides Sub Rebuild()
            Collection.Clear()
            If Viewport Is Nothing Then Exit Sub
            ' Heights use absolute values, so q1 = -3 draws the same as q1 = 3.
            Dim m = System.Math.Max(System.Math.Abs(mQ1), System.Math.Abs(mQ2))
            ' The larger value sets the full height: q1 = 2, q2 = 5 and a height of 1 give h1 =
            ' 0.4 and h2 = 1; if both values are zero, both heights are zero.
            Dim h1 = If(m = 0, 0, mHeight * System.Math.Abs(mQ1) / m), h2 = If(m = 0, 0, mHeight * System.Math.Abs(mQ2) / m)
            ' The band is built unturned along the x axis from the insert point; the rotation is
            ' applied to all parts at the end.
            Dim band As New vp_Polygon(Viewport)
            band.NewPoint(mX, mY)
            band.NewPoint(mX + mLength, mY)
            band.NewPoint(mX + mLength, mY + h2)
            band.NewPoint(mX, mY + h1)
            AddLine(band)
            Dim n = 6
            ' Seven stems at steps of length / 6, from start to end, each as high as the band at
            ' that point.
            For i = 0 To n
                Dim px = mX + mLength * i / n, ph = h1 + (h2 - h1) * i / n
                ' A stem of height zero or less is skipped, so a load that is zero at one end has
                ' no arrow there and a load that is zero everywhere has none.
                If ph <= 0 Then Continue For
                Dim stem As New vp_Line(Viewport)
                stem.SetValue(px, mY + ph, px, mY)
                AddLine(stem)
                ' Each head ends on the base line and its size follows the local height, e.g. 0.4
                ' high gives a head of 0.1.
                Arrow(px, mY, System.Math.PI / 2, System.Math.Min(ph, mHeight) / 4)
            Next
            Text.HorizontalAlignment = StringAlignment.Center
            ' The value is centred above the taller end of the band.
            AddText(mX + mLength / 2, mY + System.Math.Max(h1, h2), mValue)
            If mAngle <> 0 Then
                For Each item In Collection
                    ' Every part, text included, is turned by mAngle degrees about the insert
                    ' point.
                    item.Drive(New vp_Point(mX, mY), mAngle)
                Next
            End If
            SetBounds()
        End Sub
    End Class

    ''' <summary>A single force: an arrow of the given length pointing at (x, y) from angle degrees, with a text at its tail.</summary>
    Public Class vp_Arrow
        Inherits vp_LoadSymbol

        Private mLength, mAngle, mQ1, mQ2 As Double
        Private mValue As String = String.Empty

        ''' <summary>When False, a zero value draws nothing.</summary>
        Public Property NullValueVisibility As Boolean

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
        End Sub

        Public Sub SetValue(x As Double, y As Double, length As Double, angle As Double, text As String, q1 As Double, q2 As Double)
            mX = x : mY = y : mLength = length : mAngle = angle
            mValue = text : mQ1 = q1 : mQ2 = q2
            Rebuild()
        End Sub

        Protected Overrides Sub Rebuild()
            Collection.Clear()
            If Viewport Is Nothing Then Exit Sub
            ' A zero load draws nothing unless NullValueVisibility is set; bounds are still
            ' recomputed so they match the empty collection.
            If mQ1 = 0 AndAlso mQ2 = 0 AndAlso Not NullValueVisibility Then
                SetBounds()
                Exit Sub
            End If
            Dim a = mAngle * System.Math.PI / 180
            ' The tail lies length along the angle from (x, y); a negative length puts it on the
            ' opposite side.
            Dim tx = mX + mLength * System.Math.Cos(a), ty = mY + mLength * System.Math.Sin(a)
            Dim stem As New vp_Line(Viewport)
            stem.SetValue(tx, ty, mX, mY)
            AddLine(stem)
            ' The head sits at (x, y) with its arms toward the tail, so the arrow points at the
            ' insert point; with a length of 1 the head is 0.2 long.
            Arrow(mX, mY, a, System.Math.Abs(mLength) / 5)
            ' The value is written at the tail, away from the point the force acts on.
            AddText(tx, ty, mValue)
            SetBounds()
        End Sub
    End Class

    ''' <summary>A moment: three quarters of a circle about (x, y) with an arrow head, turning the other way when mirrored.</summary>
    Public Class vp_ArcMoment
        Inherits vp_LoadSymbol

        Private mRadius As Double
        Private mMirrored As Boolean
        Private mValue As String = String.Empty

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
        End Sub

        Public Sub SetValue(x As Double, y As Double, radius As Double, text As String, mirrored As Boolean)
            mX = x : mY = y : mRadius = radius : mValue = text : mMirrored = mirrored
            Rebuild()
        End Sub

        Protected Overrides Sub Rebuild()
            Collection.Clear()
            If Viewport Is Nothing Then Exit Sub
            Dim arc As New vp_Arc(Viewport)
            ' The arc starts at 90 degrees and sweeps 270 degrees, or the other way round when
            ' mirrored.
            Dim sweep = If(mMirrored, -270, 270)
            arc.SetValue(mX, mY, mRadius, 90, sweep)
            AddLine(arc)
            ' The end angle is 360 degrees normally and -180 degrees when mirrored, e.g. radius 1
            ' at the origin ends at (1, 0) or (-1, 0).
            Dim e = (90 + sweep) * System.Math.PI / 180
            Dim ex = mX + mRadius * System.Math.Cos(e), ey = mY + mRadius * System.Math.Sin(e)
            ' The head points along the turning direction at the arc's end.
            Arrow(ex, ey, e + If(mMirrored, System.Math.PI / 2, -System.Math.PI / 2), mRadius / 2)
            ' The value sits diagonally off the centre, radius along each axis.
            AddText(mX + mRadius, mY + mRadius, mValue)
            SetBounds()
        End Sub
    End Class

    ''' <summary>A filled arrow: the tip is StartPoint, the tail lies length behind along angle degrees.</summary>
    Public Class vp_PolygonArrow
        Inherits vp_LoadSymbol

        Private mLength, mAngle As Double

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
        End Sub

        Public ReadOnly Property StartPoint As vp_Point
            Get
                ' A new point is returned on each call, so changing it does not move the arrow.
                Return New vp_Point(mX, mY)
            End Get
        End Property

        Public Sub SetValue(x As Double, y As Double, length As Double, angle As Double)
            mX = x : mY = y : mLength = length : mAngle = angle
            Rebuild()
        End Sub

        Protected Overrides Sub Rebuild()
            Collection.Clear()
            If Viewport Is Nothing Then Exit Sub
            Dim a = mAngle * System.Math.PI / 180
            Dim tx = mX + mLength * System.Math.Cos(a), ty = mY + mLength * System.Math.Sin(a)
            Dim stem As New vp_Line(Viewport)
            stem.SetValue(tx, ty, mX, mY)
            AddLine(stem)
            Dim head As New vp_Polygon(Viewport)
            ' back is the direction from the tip to the tail; it equals the input angle for a
            ' positive length and turns by half a circle for a negative one.
            Dim back = System.Math.Atan2(ty - mY, tx - mX), s = System.Math.Abs(mLength) / 4
            head.NewPoint(mX, mY)
            ' The head is a triangle 0.3 radians to each side of the stem, a quarter of the length
            ' long, e.g. 0.25 for a length of 1.
            head.NewPoint(mX + s * System.Math.Cos(back + 0.3), mY + s * System.Math.Sin(back + 0.3))
            head.NewPoint(mX + s * System.Math.Cos(back - 0.3), mY + s * System.Math.Sin(back - 0.3))
            AddLine(head)
            ' The fill is set after AddLine and matches the line colour.
            head.FillColor = LineColor
            SetBounds()
        End Sub
    End Class

    ''' <summary>The support symbols a bearing line can end in.</summary>
    Public Class vp_Support_Point
        Public Enum eTopSupport
            eNone = 0
            eFix = 1
        End Enum

        Public Enum eButtomSupport
            eNone = 0
            eFix = 1
        End Enum
    End Class

    ''' <summary>A cut marker: a thick stroke with an arrow in the viewing direction and the cut's letter.</summary>
    Public Class CutSymbol
        Inherits vp_PartPicture

        Public Sub New()
        End Sub

        ''' <summary>Marker at (x, y), the stroke turned by angle degrees, labelled with letter.</summary>
        Public Sub SetValues(x As Double, y As Double, angle As Double, letter As String)
            ' Earlier parts are removed so calling SetValues again replaces the marker instead of
            ' adding a second one.
            Clear()
            ' The stroke is 0.15 long in world units, whatever the angle.
            Dim a = angle * System.Math.PI / 180, l = 0.15
            Dim stroke As New vp_Line(Viewport)
            stroke.SetValue(x, y, x + l * System.Math.Cos(a), y + l * System.Math.Sin(a))
            ' The stroke has its own fixed, wider line width for screen and printer.
            stroke.LineWidth = New vp_LineWidth(3, 0.5F)
            Add(stroke)
            Dim text As New vp_Text(Viewport)
            text.HorizontalAlignment = StringAlignment.Center
            text.VerticalAlignment = StringAlignment.Center
            ' The letter is centred 1.5 stroke lengths (0.225) from (x, y), just past the stroke's
            ' end.
            text.SetValue(x + l * 1.5 * System.Math.Cos(a), y + l * 1.5 * System.Math.Sin(a), letter)
            Add(text)
            SetBounds()
        End Sub
    End Class

    ''' <summary>A small axis cross drawn in screen coordinates: origin at the lower left of the box, with axis labels.</summary>
    Public Class CoordinateSystem
        Private ReadOnly mLocation As Point
        Private ReadOnly mSize As Point
        Private ReadOnly mWidth As Single
        Private ReadOnly mVertical As String
        Private ReadOnly mHorizontal As String

        Public Sub New(location As Point, size As Point, lineWidth As Single, verticalLabel As String, horizontalLabel As String)
            mLocation = location
            mSize = size
            mWidth = lineWidth
            mVertical = verticalLabel
            mHorizontal = horizontalLabel
        End Sub

        Public Sub Draw(g As Graphics)
            ' Screen y grows downward, so the origin is the lower left corner: location (10, 10)
            ' and size (50, 50) give an origin of (10, 60).
            Dim ox = mLocation.X, oy = mLocation.Y + mSize.Y
            ' Pen and font are created and disposed on each draw.
            Using pen As New Pen(Color.Black, mWidth), f As New Font("Arial", 8)
                ' The custom end cap draws the arrow head at the far end of each axis.
                pen.CustomEndCap = New Drawing2D.AdjustableArrowCap(3, 4)
                ' Each axis stops 10 pixels short of the box edge, so in the example the x axis
                ' ends at (50, 60) and the y axis at (10, 20).
                g.DrawLine(pen, ox, oy, ox + mSize.X - 10, oy)
                g.DrawLine(pen, ox, oy, ox, oy - mSize.Y + 10)
                ' Labels sit just past the end of their axis: the horizontal one at the right, the
                ' vertical one above the top.
                g.DrawString(mHorizontal, f, Brushes.Black, ox + mSize.X - 8, oy - 6)
                g.DrawString(mVertical, f, Brushes.Black, ox - 4, oy - mSize.Y - 4)
            End Using
        End Sub
    End Class

End Namespace
