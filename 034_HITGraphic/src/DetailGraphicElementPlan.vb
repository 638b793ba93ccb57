' Builds plan-view detail drawings of an element from the items in its IGraphicElement.
' DetailGraphicElementPlan takes the first item of each kind from element.Items and adds one child
' picture for each kind found: the foam body, anchors, DSLs, tension bars, shear reinforcement and
' links. DetailGraphicElement places one or two of these plans in a row with cut pictures, 200
' units apart. The foam item is looked up first because LinksPlan positions the stirrups using its
' Width. PolystyrolFoamPlan picks its outline by element type, pairing each light yellow shape
' with a copy darkened by 10% and, for some types, red side arrows.
Imports HIT.Contract
Imports SellaVia.ViewGraphic
Imports HIT.Contract.Old
Imports HIT.Graphic.Old
''' <summary>
''' Detailriss einer Stütze oder Wand dargestellt in der Draufsicht
''' </summary>
<Serializable>
Public Class DetailGraphicElementPlan
    Inherits vp_PartPicture
    ''' <summary>
    ''' Each child-plan field holds the picture that was also added to this picture's collection, or
    ''' Nothing when the element had no matching item.
    ''' </summary>
    Private _PolystyrolFoamPlan As PolystyrolFoamPlan
    Private _AnchorsPlan As AnchorsPlan
    Private _tensionBarsPlan As TensionBarPlanBase
    Private _linksPlan As LinksPlan
    Private _ShearReinforcement As ShearReinforcementsPlanBase
    Private _DSLsPlan As DSLsPlan

    Public ReadOnly Property PolystyrolFoam As PolystyrolFoamPlan
        Get
            Return _PolystyrolFoamPlan
        End Get
    End Property
    ''' <summary>
    ''' Scans Items in order and returns the first entry assignable to T, so if several items share
    ''' a type only the first is drawn. If none match it returns Nothing, which the callers test
    ''' for.
    ''' </summary>
    Private Function GetSpecificItem(Of T)(element As IGraphicElement) As T
        For i As Integer = 0 To element.Items.Count - 1
            If (TypeOf element.Items(i) Is T) Then
                Return CType(element.Items(i), T)
            End If
        Next
        Return Nothing
    End Function
    Public Sub New(element As IGraphicElement, viewPort As vp_Viewport)
        Me.Viewport = viewPort
        ' A null or empty element leaves an empty picture with only the viewport set.
        If element Is Nothing OrElse element.Items.Count = 0 Then Return
        '****  Polystyrolschaumkörper erzeugen
        Dim poly = GetSpecificItem(Of IPolystyrolFoam)(element)
        If poly IsNot Nothing Then
            _PolystyrolFoamPlan = New PolystyrolFoamPlan(element.BaseInfo, poly, viewPort)
            Me.Add(_PolystyrolFoamPlan)
        End If
        '****  Ankerstäbe erzeugen
        Dim anchors = GetSpecificItem(Of IAnchors)(element)
        If anchors IsNot Nothing Then
            _AnchorsPlan = New AnchorsPlan(anchors, viewPort)
            Me.Add(_AnchorsPlan)
        End If
        '****  DSLs erzeugen
        Dim dsls = GetSpecificItem(Of IDSLs)(element)
        If dsls IsNot Nothing Then
            _DSLsPlan = New DSLsPlan(dsls, viewPort, element.BaseInfo.Type)
            Me.Add(_DSLsPlan)
        End If

        '****  Zuganker erzeugen
        Dim tensionBars = GetSpecificItem(Of HIT.Contract.Old.ITensionBars)(element)
        If tensionBars IsNot Nothing Then
            _tensionBarsPlan = New HIT.Graphic.Old.TensionBarsPlan(tensionBars, viewPort)
            Me.Add(_tensionBarsPlan)
        Else '  neu 
            Dim tbList = GetSpecificItem(Of HIT.Contract.ITensionBarList)(element)
            If tbList IsNot Nothing Then
                ' A type containing "OU" or "OD" selects the OU/OD tension-bar drawing. Because
                ' this uses Or, both Contains calls always run.
                If element.BaseInfo.Type.Contains("OU") Or element.BaseInfo.Type.Contains("OD") Then
                    _tensionBarsPlan = New TensionBarsOuOdPlan(tbList, viewPort)
                Else
                    _tensionBarsPlan = New TensionBarsPlan(tbList, viewPort)
                End If

                Me.Add(_tensionBarsPlan)
            End If
        End If

        '****  Schubbewehrung erzeugen
        Dim shearreinforcementBars = ShearReinforcementPlanFactory.GetShearReinforcement(element, viewPort)
        If Not ReferenceEquals(shearreinforcementBars, Nothing) Then
            ' For main type "HT" with a tension-bar plan, the shear reinforcement is inserted at
            ' Count − 1, which is just before the tension-bar plan added last. The viewport is
            ' assigned here because the item goes straight into Collection rather than through
            ' Add.
            If element.BaseInfo.Element.MainType = "HT" AndAlso Not ReferenceEquals(_tensionBarsPlan, Nothing) Then
                shearreinforcementBars.Viewport = Me.Viewport
                Me.Collection.Insert(Me.Collection.Count - 1, shearreinforcementBars)
            Else
                Me.Add(shearreinforcementBars)

            End If
        End If

        ' Links erzeugen
        Dim links = GetSpecificItem(Of ILinks)(element)
        If links IsNot Nothing Then
            ' The foam item is passed along because LinksPlan offsets every stirrup by half the
            ' foam width.
            _linksPlan = New LinksPlan(links, poly, viewPort)
            Me.Add(_linksPlan)
        End If

    End Sub

    ''' <summary>
    ''' Variant for indexed corner drawings. The index goes only to the foam plan, no DSLs are
    ''' drawn, and shear reinforcement is looked up directly, with the old interface tried before
    ''' the new list.
    ''' </summary>
    Public Sub New(element As IGraphicElement, viewPort As vp_Viewport, index As Integer)
        Me.Viewport = viewPort
        If element Is Nothing OrElse element.Items.Count = 0 Then Return
        '****  Polystyrolschaumkörper erzeugen
        Dim poly = GetSpecificItem(Of IPolystyrolFoam)(element)
        If poly IsNot Nothing Then
            _PolystyrolFoamPlan = New PolystyrolFoamPlan(element.BaseInfo, poly, viewPort, index)
            Me.Add(_PolystyrolFoamPlan)
        End If
        '****  Ankerstäbe erzeugen
        Dim anchors = GetSpecificItem(Of IAnchors)(element)
        If anchors IsNot Nothing Then
            _AnchorsPlan = New AnchorsPlan(anchors, viewPort)
            Me.Add(_AnchorsPlan)
        End If

        '****  Zuganker erzeugen
        Dim tensionBars = GetSpecificItem(Of HIT.Contract.Old.ITensionBars)(element)
        If tensionBars IsNot Nothing Then
            _tensionBarsPlan = New HIT.Graphic.Old.TensionBarsPlan(tensionBars, viewPort)
            Me.Add(_tensionBarsPlan)
        Else '  neu 
            Dim tbList = GetSpecificItem(Of HIT.Contract.ITensionBarList)(element)
            If tbList IsNot Nothing Then
                If element.BaseInfo.Type.Contains("OU") Or element.BaseInfo.Type.Contains("OD") Then
                    _tensionBarsPlan = New TensionBarsOuOdPlan(tbList, viewPort)
                Else
                    _tensionBarsPlan = New TensionBarsPlan(tbList, viewPort)
                End If
                Me.Add(_tensionBarsPlan)
            End If
        End If

        '****  Schubbewehrung erzeugen
        Dim shearreinforcementBars = GetSpecificItem(Of HIT.Contract.Old.IShearReinforcements)(element)
        If shearreinforcementBars IsNot Nothing Then
            _ShearReinforcement = New HIT.Graphic.Old.ShearReinforcementsPlan(shearreinforcementBars, poly, viewPort)
            Me.Add(_ShearReinforcement)
        Else
            Dim bre = GetSpecificItem(Of HIT.Contract.IShearReinforcementList)(element)
            If bre IsNot Nothing Then
                _ShearReinforcement = New HIT.Graphic.ShearReinforcementsPlan(bre, poly, viewPort)
                Me.Add(_ShearReinforcement)
            End If
        End If

        ' Links erzeugen
        Dim links = GetSpecificItem(Of ILinks)(element)
        If links IsNot Nothing Then
            _linksPlan = New LinksPlan(links, poly, viewPort)
            Me.Add(_linksPlan)
        End If

    End Sub

End Class

''' <summary>
''' Grafische Repräsentation eines Elements in Planansicht
''' </summary>
Public Class DetailGraphicElement
    Inherits vp_PartPicture
    Private _DetailGraphicElementPlan As DetailGraphicElementPlan
    Private _DetailGraphicElementCut As DetailGraphicElementCut

    ''' <summary>
    ''' Any exception in layout, including a null element failing the first BaseInfo check, is only
    ''' logged, and the picture keeps whatever was added before the failure.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As System.IServiceProvider, ByVal element As IGraphicElement, ByVal viewPort As vp_Viewport)
        Try
            Me.Viewport = viewPort
            ' The "-ECK" test ignores case because of ToUpper. Such elements get the index-1 plan
            ' and cut here and a second, index-2 pair below.
            If element.BaseInfo IsNot Nothing AndAlso element.BaseInfo.Type.ToUpper.Contains("-ECK") Then
                ' Plan
                _DetailGraphicElementPlan = New DetailGraphicElementPlan(element, viewPort, 1)
                _DetailGraphicElementPlan.Reset()
                Me.Add(_DetailGraphicElementPlan)
                ' Schnitt 1
                _DetailGraphicElementCut = New DetailGraphicElementCut(element, viewPort, 1)
                _DetailGraphicElementCut.Drive(New vp_Point, 90)
                _DetailGraphicElementCut.Reset()
                ' The cut is placed to the right of the plan at plan width + 200 + its own width.
                ' For example, a plan 500 wide and a cut 100 wide give a move of 800.
                _DetailGraphicElementCut.Move(_DetailGraphicElementPlan.Bounds.Width + 200 + _DetailGraphicElementCut.Bounds.Width, 0)
                Me.Add(_DetailGraphicElementCut)
            Else

                ' Plan
                _DetailGraphicElementPlan = New DetailGraphicElementPlan(element, viewPort)
                _DetailGraphicElementPlan.Reset()
                Me.Add(_DetailGraphicElementPlan)
                ' Schnitt 1
                _DetailGraphicElementCut = New DetailGraphicElementCut(serviceContainer, element, viewPort)
                _DetailGraphicElementCut.Drive(New vp_Point, 90)
                _DetailGraphicElementCut.Reset()
                _DetailGraphicElementCut.Move(_DetailGraphicElementPlan.Bounds.Width + 200 + _DetailGraphicElementCut.Bounds.Width, 0)
                Me.Add(_DetailGraphicElementCut)
            End If

            ' This repeats the "-ECK" test so the second pair is appended after the first plan and
            ' cut already exist and their widths are known.
            If element.BaseInfo IsNot Nothing AndAlso element.BaseInfo.Type.ToUpper.Contains("-ECK") Then

                ' Plan 2
                Dim dgp2 = New DetailGraphicElementPlan(element, viewPort, 2)
                dgp2.Reset()
                ' Unlike the cut, this plan is reset before Drive and is driven by 180 instead of
                ' 90.
                dgp2.Drive(New vp_Point, 180)
                ' The offset chains every earlier width plus a 200 gap. With widths 500, 100 and
                ' 500, the second plan moves by 500 + 200 + 100 + 200 + 500 = 1500.
                dgp2.Move(_DetailGraphicElementPlan.Bounds.Width + 200 + _DetailGraphicElementCut.Bounds.Width + 200 + dgp2.Bounds.Width, 0)
                Me.Add(dgp2)
                Dim dgc2 = New DetailGraphicElementCut(element, viewPort, 2)
                dgc2.Drive(New vp_Point, 90)
                dgc2.Reset()
                ' The second cut continues the same chain, adding one more 200 gap and its own
                ' width.
                dgc2.Move(_DetailGraphicElementPlan.Bounds.Width + 200 + _DetailGraphicElementCut.Bounds.Width + 200 + dgp2.Bounds.Width + 200 + dgc2.Bounds.Width, 0)
                Me.Add(dgc2)
            End If

        Catch ex As Exception
            SellaVia.Log.LogWriter.Write(SellaVia.Log.ELogType.Error, ex)
        End Try

    End Sub
End Class
''' <summary>
''' Links
''' </summary>
<Serializable>
Public Class LinksPlan
    Inherits vp_PartPicture

    ''' <summary>
    ''' Each stirrup is built at the origin, shifted left and down, driven by 90, and then moved
    ''' right by the running sum of the dxPoint.dx values.
    ''' </summary>
    Public Sub New(ByVal links As ILinks, ByVal poly As IPolystyrolFoam, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        Dim dx As Double = 0
        For i As Integer = 0 To links.StirrupList.Count - 1
            Dim lPlan = New LinkPlan(links.StirrupList(i), viewPort)
            ' The shift is −(l + 30 + foam width / 2) horizontally and −ds/2 vertically. For
            ' example, l = 400, foam width 80 and ds = 10 give (−470, −5).
            lPlan.Move(-links.StirrupList(i).l - 30 - poly.Width / 2, -links.StirrupList(i).ds / 2)
            lPlan.Drive(New vp_Point, 90)
            Me.Add(lPlan)
            ' dx is accumulated before the move, so even the first stirrup is moved by its own dx.
            ' With dx = 100 for each stirrup, they land at +100, +200 and so on.
            dx += links.StirrupList(i).dxPoint.dx
            lPlan.Move(dx, 0)
        Next
    End Sub

End Class
<Serializable>
Public Class LinkPlan
    Inherits vp_PartPicture
    ''' <summary>
    ''' Holds a vp_Rectangle through a vp_Polygon reference. Its points are replaced by the bar
    ''' outline built in the constructor.
    ''' </summary>
    Private Bar As vp_Polygon
    Public Sub New(ByVal links As ILink, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        Bar = New vp_Rectangle
        Me.Add(Bar)
        '                                                               links
        Bar.NewPoint(0, 0)
        ' Each straight leg is l − ds/2 long, joined by a 180 curve from CreateCurve. For example,
        ' l = 400 and ds = 10 give legs of 395, and the last point steps back by the same amount.
        Bar.NewPointDelta(links.l - (links.ds / 2), 0)
        Bar.CreateCurve(0, links.ds / 2, 180, 8)
        Bar.NewPointDelta(-links.l + (links.ds / 2), 0)
    End Sub
    ''' <summary>
    ''' Converts each polygon point to screen coordinates through the viewport, then fills the
    ''' outline with a linear gradient. Polygons with fewer than three points are skipped, and zero
    ''' points give an empty array with upper bound −1.
    ''' </summary>
    Private Sub DrawBrush(g As Drawing.Graphics, poly As vp_Polygon, Color1 As Drawing.Color, Color2 As Drawing.Color)
        Dim points(0 To poly.Count - 1) As Drawing.PointF
        If points.GetUpperBound(0) > 1 Then
            For i As Integer = 0 To points.GetUpperBound(0)
                Me.Viewport.TransformPoint(poly.Point(i))
                points(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
            Next
            ' This is the midpoint of the first and last drawn points. For example, x0 = 10 and xn
            ' = 30 give (10 + 30) / 2 = 20.
            Dim point2 As Drawing.PointF = New PointF((poly.Point(0).XDraw + poly.Point(poly.Count - 1).XDraw) / 2, (poly.Point(0).YDraw + poly.Point(poly.Count - 1).YDraw) / 2)
            Using b As New Drawing.Drawing2D.LinearGradientBrush(New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw),
                                                                point2,
                                                                Color1, Color2)
            ' With TileFlipX the gradient mirrors past the midpoint. The fill therefore runs from
            ' Color1 at the first point to Color2 at the middle and back to Color1 at the last
            ' point.
            b.WrapMode = Drawing.Drawing2D.WrapMode.TileFlipX
            g.FillPolygon(b, points)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' The gradient is filled before MyBase.Draw, so anything the base class draws appears over the
    ''' fill.
    ''' </summary>
    Public Overrides Sub Draw(ByRef objG As Drawing.Graphics)
        DrawBrush(objG, Bar, Drawing.Color.Gray, Drawing.Color.LightGray)
        MyBase.Draw(objG)
    End Sub
End Class
<Serializable>
Public Class PolystyrolFoamPlan
    Inherits vp_PartPicture

    ''' <summary>
    ''' _topRect and _secondRect, or the two polygons for corner types, form the foam body. _ns is
    ''' the extra border width of the darker shape.
    ''' </summary>
    Private _topRect As vp_Rectangle
    Private _secondRect As vp_Rectangle
    Private _slabSideArrow As vp_Polygon
    Private _slabSideArrow2 As vp_Polygon
    Private _ns As Double
    Private _polygon As vp_Polygon
    Private _secondPolygon As vp_Polygon
    Public Sub New(element As IBaseInfo, polystyrolFoam As IPolystyrolFoam, viewPort As vp_Viewport)
        MyBase.New()
        Me.Viewport = viewPort
        ' The order of the tests matters. Main type "VT" wins over the interface checks, and
        ' IHit2Element is tested before IHTElement. Any other element gets a single light yellow
        ' rectangle centred on y = 0.
        If element.Element.MainType = "VT" Then

            CreateVTElement(polystyrolFoam)

        ElseIf TypeOf element.Element Is IHit2Element Then

            ' The "-COR" test is case-sensitive. It also casts to IHitElement, so an IHit2Element
            ' that does not implement IHitElement would throw here.
            If CType(element.Element, IHitElement).Type.Contains("-COR") Then
                CreateHit2CornerElement(polystyrolFoam)
            Else
                CreateHit2Element(polystyrolFoam)
            End If

        ElseIf TypeOf element.Element Is IHTElement Then
            CreateHTElement(polystyrolFoam)
        Else
            Dim rect As New vp_Rectangle
            Me.Add(rect)
            rect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width)
            rect.Move(0, -polystyrolFoam.Width / 2)
            rect.FillColor = Drawing.Color.LightYellow
        End If

        _slabSideArrow = New vp_Polygon(viewPort)
        Me.Add(_slabSideArrow)
        _slabSideArrow.FillColor = Drawing.Color.Red
        ' Red arrow outline: the tip is at (0,0), the head is 34 wide at y = 31, and the shaft is
        ' 16 wide down to y = 65, so Bounds.Height is 65.
        _slabSideArrow.NewPoint(0, 0)
        _slabSideArrow.NewPoint(17, 31)
        _slabSideArrow.NewPoint(8, 31)
        _slabSideArrow.NewPoint(8, 65)
        _slabSideArrow.NewPoint(-8, 65)
        _slabSideArrow.NewPoint(-8, 31)
        _slabSideArrow.NewPoint(-17, 31)

        _slabSideArrow2 = _slabSideArrow.Clone()
        Me.Add(_slabSideArrow2)

        ' Corner elements drop both arrows. HT elements keep one arrow at mid-length. All others
        ' get two arrows, each 20 in from an end, and every kept arrow is shifted up by half its
        ' height.
        If TypeOf element.Element Is IHit2Element AndAlso CType(element.Element, IHitElement).Type.Contains("-COR") Then
            Me.Remove(_slabSideArrow)
            Me.Remove(_slabSideArrow2)
            Return
        ElseIf TypeOf element.Element Is IHTElement Then
            _slabSideArrow.Move(polystyrolFoam.Length / 2, -_slabSideArrow.Bounds.Height / 2)
            Me.Remove(_slabSideArrow2)
            _slabSideArrow2 = Nothing
        Else
            _slabSideArrow.Move(20, -_slabSideArrow.Bounds.Height / 2)
            _slabSideArrow2.Move(polystyrolFoam.Length - 20, -_slabSideArrow.Bounds.Height / 2)
        End If
    End Sub

    ''' <summary>
    ''' Indexed variant used for "-ECK" drawings. For any element whose Element is IHitElement, the
    ''' darker border rectangle is removed again at the end.
    ''' </summary>
    Sub New(element As IBaseInfo, polystyrolFoam As IPolystyrolFoam, viewPort As vp_Viewport, index As Integer)
        MyBase.New()
        Me.Viewport = viewPort
        _topRect = New vp_Rectangle
        _secondRect = New vp_Rectangle
        _ns = 13.5
        Me.Add(_secondRect)
        Me.Add(_topRect)

        If index.Equals(1) And element.Type.ToUpper.Contains("-ECK") Then ' Index kann  1 oder 2 sein  und ist bei 1 x-Achse bei 2 y-Achse
            ' A corner leg is shortened by the foam width. For example, Length 600 and Width 80
            ' give 520; index 1 starts at x = 0 and index 2 at x = −80, ending at 440.
            _topRect.SetValue(0, 0, polystyrolFoam.Length - polystyrolFoam.Width, polystyrolFoam.Width)
            _secondRect.SetValue(0, 0, polystyrolFoam.Length - polystyrolFoam.Width, polystyrolFoam.Width + _ns * 2)
        ElseIf index.Equals(2) And element.Type.ToUpper.Contains("-ECK") Then
            _topRect.SetValue(-polystyrolFoam.Width, 0, polystyrolFoam.Length - polystyrolFoam.Width, polystyrolFoam.Width)
            _secondRect.SetValue(-polystyrolFoam.Width, 0, polystyrolFoam.Length - polystyrolFoam.Width, polystyrolFoam.Width + _ns * 2)
        Else
            _topRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width)
            _secondRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width + _ns * 2)
        End If

        _topRect.Move(0, -polystyrolFoam.Width / 2)
        ' Both rectangles are centred on y = 0. With Width 80 and _ns 13.5, the border rectangle
        ' is 107 high and spans −53.5 to 53.5.
        _secondRect.Move(0, -(polystyrolFoam.Width + _ns * 2) / 2)

        _topRect.FillColor = Drawing.Color.LightYellow

        Dim c = _topRect.FillColor
        ' Darkens the colour by 10% per channel and keeps alpha, with CByte rounding half to even.
        ' LightYellow (255,255,224) becomes (230,230,202).
        c = Drawing.Color.FromArgb(c.A, CByte(c.R * 0.9), CByte(c.G * 0.9), CByte(c.B * 0.9))
        _secondRect.FillColor = c

        If TypeOf element.Element Is IHitElement Then
            Me.Remove(_secondRect)
        End If

    End Sub
    ''' <summary>
    ''' VT foam is drawn as two offset rectangles of height Width − 10. With Width 80, the top one
    ''' spans y −60 to 10 and the second, shifted by _ns = 30, spans −30 to 40.
    ''' </summary>
    Private Sub CreateVTElement(polystyrolFoam As IPolystyrolFoam)

        _topRect = New vp_Rectangle
        _secondRect = New vp_Rectangle
        _ns = 30
        Dim innerfoam As Double = 10

        ' The darker shape is added before the light one so it comes first in the collection, and
        ' the same order is used in every foam builder.
        Me.Add(_secondRect)
        Me.Add(_topRect)

        _topRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width - innerfoam)
        _topRect.Move(0, -(polystyrolFoam.Width + _ns + innerfoam) / 2)
        _topRect.FillColor = Drawing.Color.LightYellow
        _secondRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width - innerfoam)
        _secondRect.Move(0, -(polystyrolFoam.Width + _ns + innerfoam) / 2 + _ns)

        Dim c = _topRect.FillColor
        c = Drawing.Color.FromArgb(c.A, CByte(c.R * 0.9), CByte(c.G * 0.9), CByte(c.B * 0.9))
        _secondRect.FillColor = c

    End Sub
    
    ''' <summary>
    ''' Same geometry as CreateHTElement: a centred light rectangle and a border rectangle that is
    ''' 13.5 larger on each side.
    ''' </summary>
    Private Sub CreateHit2Element(polystyrolFoam As IPolystyrolFoam)
        _topRect = New vp_Rectangle
        _secondRect = New vp_Rectangle
        _ns = 13.5
        Me.Add(_secondRect)
        Me.Add(_topRect)
        _topRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width)
        _topRect.Move(0, -polystyrolFoam.Width / 2)
        _topRect.FillColor = Drawing.Color.LightYellow
        _secondRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width + _ns * 2)
        _secondRect.Move(0, -(polystyrolFoam.Width + _ns * 2) / 2)

        Dim c = _topRect.FillColor
        c = Drawing.Color.FromArgb(c.A, CByte(c.R * 0.9), CByte(c.G * 0.9), CByte(c.B * 0.9))
        _secondRect.FillColor = c

    End Sub
    Private Sub CreateHTElement(polystyrolFoam As IPolystyrolFoam)
        _topRect = New vp_Rectangle
        _secondRect = New vp_Rectangle
        _ns = 13.5

        Me.Add(_secondRect)
        Me.Add(_topRect)

        _topRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width)
        _topRect.Move(0, -polystyrolFoam.Width / 2)
        _topRect.FillColor = Drawing.Color.LightYellow
        _secondRect.SetValue(0, 0, polystyrolFoam.Length, polystyrolFoam.Width + _ns * 2)
        _secondRect.Move(0, -(polystyrolFoam.Width + _ns * 2) / 2)

        Dim c = _topRect.FillColor
        c = Drawing.Color.FromArgb(c.A, CByte(c.R * 0.9), CByte(c.G * 0.9), CByte(c.B * 0.9))
        _secondRect.FillColor = c
    End Sub
    ''' <summary>
    ''' Builds an L-shaped foam outline with an inner leg of 50. With Width 80, the points are
    ''' (0,0), (0,130), (130,130), (130,50), (80,50) and (80,0), and the move shifts them down by
    ''' 50.
    ''' </summary>
    Private Sub CreateHit2CornerElement(polystyrolFoam As IPolystyrolFoam)

        _polygon = New vp_Polygon
        _secondPolygon = New vp_Polygon
        _ns = 13.5

        Me.Add(_secondPolygon)
        Me.Add(_polygon)

        Dim innerFoam As Double = 50

        _polygon.NewPoint(0, 0)
        _polygon.NewPointDelta(0, polystyrolFoam.Width + innerFoam)
        _polygon.NewPointDelta(polystyrolFoam.Width + innerFoam, 0)

        _polygon.NewPointDelta(0, -polystyrolFoam.Width)
        _polygon.NewPointDelta(-innerFoam, 0)
        _polygon.NewPointDelta(0, -innerFoam)

        _polygon.FillColor = Drawing.Color.LightYellow
        _polygon.Move(0, -innerFoam)

        ' The first darker polygon is a strip 13.5 wide along the left and top outer edges of the
        ' L, from (−13.5,0) to (130,143.5).
        _secondPolygon.NewPoint(-_ns, 0)
        _secondPolygon.NewPointDelta(0, polystyrolFoam.Width + innerFoam + _ns)
        _secondPolygon.NewPointDelta(polystyrolFoam.Width + innerFoam + _ns, 0)

        _secondPolygon.NewPointDelta(0, -_ns)
        _secondPolygon.NewPointDelta(-polystyrolFoam.Width - innerFoam, 0)
        _secondPolygon.NewPointDelta(0, -polystyrolFoam.Width - innerFoam)

        _secondPolygon.Move(0, -innerFoam)

        Dim c = _polygon.FillColor
        c = Drawing.Color.FromArgb(c.A, CByte(c.R * 0.9), CByte(c.G * 0.9), CByte(c.B * 0.9))
        _secondPolygon.FillColor = c

        ' zweites Polygon plus rechte obere Ecke 
        _secondPolygon = New vp_Polygon

        Me.Add(_secondPolygon)

        ' The inner-corner strip, 13.5 wide, traces (80,0), (80,50), (130,50), (130,36.5),
        ' (93.5,36.5) and (93.5,0) for Width 80, and then takes the same darkened colour.
        _secondPolygon.NewPoint(polystyrolFoam.Width, 0)
        _secondPolygon.NewPointDelta(0, innerFoam)
        _secondPolygon.NewPointDelta(innerFoam, 0)

        _secondPolygon.NewPointDelta(0, -_ns)
        _secondPolygon.NewPointDelta(-innerFoam + _ns, 0)
        _secondPolygon.NewPointDelta(0, -innerFoam + _ns)

        _secondPolygon.Move(0, -innerFoam)
        _secondPolygon.FillColor = c

    End Sub
End Class
