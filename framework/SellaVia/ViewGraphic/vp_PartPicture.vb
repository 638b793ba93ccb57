Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms

Namespace ViewGraphic

    ''' <summary>
    ''' A composite drawing: its parts are drawn in order, and its bounds are the union of the
    ''' bounds of its visible parts. Subclasses build their parts and may override the transforms.
    ''' </summary>
    Public Class vp_PartPicture
        Inherits vp_ViewBase

        Private mCollection As New List(Of vp_ViewBase)
        Protected mBounds As RectangleF

        Public Sub New()
        End Sub

        Public Sub New(viewport As vp_Viewport)
            Me.Viewport = viewport
        End Sub

        ''' <summary>Setting the viewport also gives it to every part that has none.</summary>
        Public Overrides Property Viewport As vp_Viewport
            Get
                Return MyBase.Viewport
            End Get
            Set(value As vp_Viewport)
                MyBase.Viewport = value
                For Each item In mCollection
                    If item.Viewport Is Nothing Then item.Viewport = value
                Next
            End Set
        End Property

        Public ReadOnly Property Collection As List(Of vp_ViewBase)
            Get
                Return mCollection
            End Get
        End Property

        Public Overrides ReadOnly Property List As List(Of vp_ViewBase)
            Get
                Return mCollection
            End Get
        End Property

        Public Overrides ReadOnly Property Bounds As RectangleF
            Get
                Return mBounds
            End Get
        End Property

        ''' <summary>Adds a part; a part without a viewport gets this one's.</summary>
        Public Sub Add(item As vp_ViewBase)
            If item Is Nothing Then Exit Sub
            If item.Viewport Is Nothing Then item.Viewport = Viewport
            mCollection.Add(item)
        End Sub

        Public Sub Remove(item As vp_ViewBase)
            mCollection.Remove(item)
        End Sub

        ''' <summary>Moves a part to the start of the collection, so that it is drawn behind the others.</summary>
        Public Sub BringToBack(item As vp_ViewBase)
            If mCollection.Remove(item) Then mCollection.Insert(0, item)
        End Sub

        Public Overridable Sub Clear()
            mCollection.Clear()
            mBounds = RectangleF.Empty
        End Sub

        ''' <summary>Releases the parts, nested pictures first.</summary>
        Public Overridable Sub FreeObject()
            For Each item In mCollection.OfType(Of vp_PartPicture)().ToArray()
                item.FreeObject()
            Next
            Clear()
        End Sub

        ''' <summary>Releases the parts (as FreeObject).</summary>
        Public Sub Dispose()
            FreeObject()
        End Sub

        ''' <summary>Recomputes the bounds of the whole tree and adds them to the viewport's extents.</summary>
        Public Overridable Sub Reset()
            UpdateBounds()
            If Visible AndAlso Viewport IsNot Nothing Then Viewport.Union(mBounds)
        End Sub

        ''' <summary>Recomputes the bounds after the parts changed (043 places its legend against them).</summary>
        Protected Sub SetMinMax()
            UpdateBounds()
        End Sub

        Friend Sub UpdateBounds()
            For Each item In mCollection.OfType(Of vp_PartPicture)()
                item.UpdateBounds()
            Next
            SetBounds()
        End Sub

        ''' <summary>Union of the bounds of the visible parts; an empty picture gets an empty rectangle.</summary>
        Protected Overridable Sub SetBounds()
            Dim first = True
            Dim l, b, r, t As Single
            For Each item In mCollection
                If Not item.Visible Then Continue For
                Dim rb = item.Bounds
                If TypeOf item Is vp_PartPicture AndAlso CType(item, vp_PartPicture).mCollection.Count = 0 Then Continue For
                If first Then
                    l = rb.Left : b = rb.Top : r = rb.Right : t = rb.Bottom : first = False
                Else
                    l = System.Math.Min(l, rb.Left) : b = System.Math.Min(b, rb.Top)
                    r = System.Math.Max(r, rb.Right) : t = System.Math.Max(t, rb.Bottom)
                End If
            Next
            mBounds = If(first, RectangleF.Empty, RectangleF.FromLTRB(l, b, r, t))
        End Sub

        Public Overrides Sub Draw(ByRef objG As Graphics)
            If Not Visible Then Exit Sub
            For Each item In mCollection.ToArray()
                If item.Visible Then item.Draw(objG)
            Next
        End Sub

        ''' <summary>Draws for the printer into the viewport's area at the viewport's current scale.</summary>
        Public Overridable Sub Print(ByRef g As Graphics)
            Viewport.Printing = True
            Try
                Draw(g)
            Finally
                Viewport.Printing = False
            End Try
        End Sub

        Public Overrides Sub Move(dx As Double, dy As Double)
            For Each item In mCollection
                item.Move(dx, dy)
            Next
            SetBounds()
        End Sub

        ''' <summary>Moves in the plane through Move(dx, dy), so overrides of it apply, and every part by dz.</summary>
        Public Overrides Sub Move(dx As Double, dy As Double, dz As Double)
            Move(dx, dy)
            If dz = 0 Then Exit Sub
            For Each item In mCollection
                item.Move(0, 0, dz)
            Next
        End Sub

        ''' <summary>Moves the picture so that its lower left bounds corner lies at (x, y).</summary>
        Public Overridable Sub MoveTo(x As Double, y As Double)
            SetBounds()
            Move(x - mBounds.X, y - mBounds.Y)
        End Sub

        Public Overrides Sub Drive(DrivePoint As vp_Point, Angle As Double)
            For Each item In mCollection
                item.Drive(DrivePoint, Angle)
            Next
            SetBounds()
        End Sub

        Public Overrides Sub Mirror(BasisPoint As vp_Point, Angle As Double)
            For Each item In mCollection
                item.Mirror(BasisPoint, Angle)
            Next
            SetBounds()
        End Sub

        Public Overrides Sub Scaling(sx As Double, sy As Double)
            For Each item In mCollection
                item.Scaling(sx, sy)
            Next
            SetBounds()
        End Sub

        ''' <summary>A deep copy: every part is cloned, and a subclass's field that holds one of the parts
        ''' (034's outlines it fills) holds that part's copy, so the copy draws where it is moved.</summary>
        Public Overrides Function Clone() As vp_ViewBase
            Dim c = CType(MemberwiseClone(), vp_PartPicture)
            c.mCollection = mCollection.Select(Function(i) i.Clone()).ToList()
            Dim t = [GetType]()
            Do Until t Is GetType(vp_PartPicture)
                For Each f In t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                    Dim i = mCollection.IndexOf(TryCast(f.GetValue(Me), vp_ViewBase))
                    If i >= 0 Then f.SetValue(c, c.mCollection(i))
                Next
                t = t.BaseType
            Loop
            Return c
        End Function

        Friend Overrides Function GetPoints() As IEnumerable(Of vp_Point)
            Return mCollection.Where(Function(i) i.Visible).SelectMany(Function(i) i.GetPoints())
        End Function

        Friend Overrides Sub WriteDXF(w As DxfWriter)
            For Each item In mCollection
                If item.Visible Then item.WriteDXF(w)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The top picture of a viewport: background, fitting, printing, saving as image or DXF,
    ''' measuring distances and the file name the context menu offers.
    ''' </summary>
    Public Class vp_Picture
        Inherits vp_PartPicture

        Public Property BackColor As Color = Color.White
        Public ReadOnly Property MeasureDistance As vp_MeasureDistance
        Public ReadOnly Property ContextMenuProvider As New vp_ContextMenuProvider(Me)

        Public Sub New(viewport As vp_Viewport)
            MyBase.New(viewport)
            viewport.Picture = Me
            MeasureDistance = New vp_MeasureDistance(viewport)
        End Sub

        ''' <summary>The extents of the viewport become the bounds of this picture.</summary>
        Public Overrides Sub Reset()
            Viewport.Reset()
            MyBase.Reset()
        End Sub

        ''' <summary>Fits the picture into the viewport's area and draws it for the printer.</summary>
        Public Overloads Overrides Sub Print(ByRef g As Graphics)
            Viewport.SetScale()
            MyBase.Print(g)
        End Sub

        ''' <summary>Prints at the physical scale 1 : printer.Scale, top left in the page's margin bounds.</summary>
        Public Overloads Sub Print(printer As Print_PHYSICAL, g As Graphics)
            Reset()
            Dim ps = printer.PrintDocument.DefaultPageSettings
            Dim m = ps.Margins
            Dim area = New RectangleF(ps.Bounds.X + m.Left, ps.Bounds.Y + m.Top, ps.Bounds.Width - m.Left - m.Right, ps.Bounds.Height - m.Top - m.Bottom)
            ' Page units per world unit: millimetres of one world unit at the scale, in hundredths of an inch.
            Dim mmPerUnit = vp_Viewport.UnitInMillimetre(Viewport.PrinterMeasure) / printer.Scale
            Dim unitsPerMm = vp_Viewport.MillimetreToPage(g, 1)
            Dim b = Bounds
            Dim w = CSng(b.Width * mmPerUnit * unitsPerMm), h = CSng(b.Height * mmPerUnit * unitsPerMm)
            Dim view = Viewport.SaveView()
            Try
                Viewport.SetMargin(0, 0)
                Viewport.Size(area.X, area.Y, w, h, False)
                Viewport.SetScale()
                MyBase.Print(g)
            Finally
                Viewport.RestoreView(view)
            End Try
        End Sub

        ''' <summary>The whole picture fitted into a bitmap of the given size.</summary>
        Public Function ToBitmap(width As Integer, height As Integer) As Bitmap
            Dim bmp As New Bitmap(width, height)
            Dim view = Viewport.SaveView()
            Using g = Graphics.FromImage(bmp)
                g.Clear(BackColor)
                Viewport.Size(0, 0, width, height, False)
                Reset()
                Viewport.SetScale()
                Draw(g)
            End Using
            Viewport.RestoreView(view)
            Return bmp
        End Function

        Public Sub CopyToClipboard()
            Dim a = Viewport.Area
            Clipboard.SetImage(ToBitmap(CInt(System.Math.Max(a.Width, 1)), CInt(System.Math.Max(a.Height, 1))))
        End Sub

        Public Sub Save(fileName As String, format As ImageFormat)
            Dim a = Viewport.Area
            Using bmp = ToBitmap(CInt(System.Math.Max(a.Width, 1)), CInt(System.Math.Max(a.Height, 1)))
                bmp.Save(fileName, format)
            End Using
        End Sub

        ''' <summary>Writes the visible lines, polylines, circles, arcs and texts as an ASCII DXF file in world coordinates,
        ''' as ANSI (Windows-1252) text without a byte-order mark on every platform.</summary>
        Public Sub DXF(fileName As String)
            Using sw As New StreamWriter(fileName, False, System.Text.Encoding.GetEncoding(1252))
                Dim w As New DxfWriter(sw, Viewport)
                w.Begin()
                WriteDXF(w)
                w.Finish()
            End Using
        End Sub
    End Class

    ''' <summary>Writes the ENTITIES section of an AutoCAD R12 ASCII DXF file.</summary>
    Friend Class DxfWriter
        Private ReadOnly mOut As TextWriter
        Private ReadOnly mViewport As vp_Viewport

        Public Sub New(out As TextWriter, viewport As vp_Viewport)
            mOut = out
            mViewport = viewport
        End Sub

        Private Sub Pair(code As Integer, value As String)
            mOut.WriteLine(code.ToString(CultureInfo.InvariantCulture))
            mOut.WriteLine(value)
        End Sub

        Private Sub Pair(code As Integer, value As Double)
            Pair(code, value.ToString("0.0#########", CultureInfo.InvariantCulture))
        End Sub

        Private Sub Entity(name As String, color As Byte)
            Pair(0, name)
            Pair(8, If(String.IsNullOrEmpty(mViewport.DXFLayer), "0", mViewport.DXFLayer))
            Pair(62, color.ToString(CultureInfo.InvariantCulture))
        End Sub

        Private Sub Point(p As vp_Point, offset As Integer)
            Pair(10 + offset, p.X)
            Pair(20 + offset, p.Y)
            Pair(30 + offset, p.Z)
        End Sub

        Public Sub Begin()
            Pair(0, "SECTION")
            Pair(2, "ENTITIES")
        End Sub

        Public Sub Finish()
            Pair(0, "ENDSEC")
            Pair(0, "EOF")
        End Sub

        Public Sub Line(p1 As vp_Point, p2 As vp_Point, color As Byte)
            Entity("LINE", color)
            Point(p1, 0)
            Point(p2, 1)
        End Sub

        Public Sub PolyLine(points As IList(Of vp_Point), closed As Boolean, color As Byte)
            If points.Count < 2 Then Exit Sub
            Entity("POLYLINE", color)
            Pair(66, "1")
            Pair(10, 0.0) : Pair(20, 0.0) : Pair(30, 0.0)
            Pair(70, If(closed, "1", "0"))
            For Each p In points
                Entity("VERTEX", color)
                Point(p, 0)
            Next
            Pair(0, "SEQEND")
        End Sub

        Public Sub Circle(center As vp_Point, radius As Double, color As Byte)
            Entity("CIRCLE", color)
            Point(center, 0)
            Pair(40, radius)
        End Sub

        Public Sub Arc(center As vp_Point, radius As Double, startAngle As Double, endAngle As Double, color As Byte)
            Entity("ARC", color)
            Point(center, 0)
            Pair(40, radius)
            Pair(50, startAngle)
            Pair(51, endAngle)
        End Sub

        ''' <summary>A text whose height is the font's printed height in world units.</summary>
        Public Sub Text(insert As vp_Point, value As String, font As Font, angle As Double)
            If String.IsNullOrEmpty(value) Then Exit Sub
            Entity("TEXT", 7)
            Point(insert, 0)
            Pair(40, font.SizeInPoints / 72 * 25.4 / vp_Viewport.UnitInMillimetre(mViewport.PrinterMeasure))
            Pair(1, value)
            Pair(50, angle)
        End Sub
    End Class

    ''' <summary>Measures the distance between the next two points clicked in the viewport.</summary>
    Public Class vp_MeasureDistance
        Private ReadOnly mViewport As vp_Viewport

        Public Event Stoped As EventHandler

        Friend Sub New(viewport As vp_Viewport)
            mViewport = viewport
        End Sub

        Public ReadOnly Property StartPoint As vp_Point
        Public ReadOnly Property EndPoint As vp_Point
        Friend ReadOnly Property Active As Boolean

        Public ReadOnly Property Distance As Double
            Get
                If _StartPoint Is Nothing OrElse _EndPoint Is Nothing Then Return 0
                Return Geo.Distance(_StartPoint, _EndPoint)
            End Get
        End Property

        Public Sub Start()
            _StartPoint = Nothing
            _EndPoint = Nothing
            _Active = True
            mViewport.MeasureDistance = Me
        End Sub

        Friend Sub Pick(p As vp_Point)
            If _StartPoint Is Nothing Then
                _StartPoint = p
            Else
                _EndPoint = p
                _Active = False
                RaiseEvent Stoped(Me, EventArgs.Empty)
            End If
        End Sub
    End Class

    ''' <summary>The picture's context menu: copy, save as image and DXF, offering the file name GetFileName gives.</summary>
    Public Class vp_ContextMenuProvider
        Private ReadOnly mPicture As vp_Picture

        Friend Sub New(picture As vp_Picture)
            mPicture = picture
        End Sub

        Public Property GetFileName As Func(Of String)

        Public Function CreateMenu() As ContextMenuStrip
            Dim menu As New ContextMenuStrip()
            menu.Items.Add("Copy", Nothing, Sub() mPicture.CopyToClipboard())
            menu.Items.Add("Save...", Nothing, Sub() SaveAs("PNG (*.png)|*.png", Sub(f) mPicture.Save(f, ImageFormat.Png)))
            menu.Items.Add("DXF...", Nothing, Sub() SaveAs("DXF-Format (*.DXF)|*.DXF", Sub(f) mPicture.DXF(f)))
            Return menu
        End Function

        Private Sub SaveAs(filter As String, write As Action(Of String))
            Using dlg As New SaveFileDialog()
                dlg.Filter = filter
                If GetFileName IsNot Nothing Then dlg.FileName = GetFileName.Invoke()
                If dlg.ShowDialog() = DialogResult.OK Then write(dlg.FileName)
            End Using
        End Sub
    End Class

End Namespace
