' Draws a rectangular height-offset marker: a filled four-point polygon outlined by four border
' lines, with one or two of the edges dashed. Width comes from the constructor, converted to
' metres, and height comes from the component height hHit.h in metres. Init must run before Modify
' or MoveTo, because it resolves the geometry and bearing components and builds the shapes through
' CreateNewGraphic. ModifyGraphic then writes every corner according to the offset type fixed at
' construction. Modify redoes that layout for matching property names and then calls SetBounds;
' MoveTo redoes the layout and then shifts it.
Imports FentaVan.Extensions
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic

Public Class CutHeightOffset
    Inherits vp_PartPicture
    Implements IHITGraphic

#Region "Member"
    Public Enum ELocation
        LEFT = 0
        RIGHT = 1
    End Enum

    Dim pos As HitPosition = Nothing
    Private hHit As hHitGeometry
    Private location As ELocation
    Private heightOffset As vp_Polygon
    Dim borderLine1 As vp_Line
    Dim borderLine2 As vp_Line
    Dim borderLine3 As vp_Line
    Dim borderLine4 As vp_Line
    ''' <summary>
    ''' Default width, replaced in the constructor by the given Linear value in metres.
    ''' </summary>
    Private offsetWidth As Double = 1.2
    ''' <summary>
    ''' Recomputed in Init and in every ModifyGraphic call as hHit height plus 0.1, or plus 0.32 for
    ''' HIT_STORE, so this initial value is never drawn.
    ''' </summary>
    Private offsetHeight As Double = 10.0

    Private ReadOnly m_serviceContainer As IServiceProvider
    Private m_colorBinding As Hardcodet.Util.Dependencies.LambdaBinding
    Private bearingData As IBearingData
    Private bearingCase As HitBearingBase

    Private bearingCase3 As HitBearingCase3

    Private direction As ExtraLineLoad.DirectionType
    ''' <summary>
    ''' Art der Höhenversatz:
    ''' 1. Unten: Geometrie.cs. BBASE bis vorher nach unten
    ''' 2. Oben: Geometrie.cs. BBASE bis nachher nach oben
    ''' 3. Firsthalle
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_offsetType As HeightOffsetType

    ''' <summary>
    ''' The offset type is set once in the constructor and chooses the layout branch in
    ''' ModifyGraphic.
    ''' </summary>
    Public ReadOnly Property OffsetType As HeightOffsetType
        Get
            Return m_offsetType
        End Get
    End Property
#End Region



#Region "Konstruktor"

    Public Sub New(serviceContainer As IServiceProvider, _Viewport As vp_Viewport,
                   location As ELocation, direction As ExtraLineLoad.DirectionType,
                   heightOfssetType As HeightOffsetType, offsetWidth As Linear)
        MyBase.New(_Viewport)
        m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))
        Me.location = location
        Me.direction = direction 'neu
        Me.m_offsetType = heightOfssetType
        ' Converting to metres keeps the width in the same unit as hHit.h(Linear.m), which all
        ' corner coordinates mix with it.
        Me.offsetWidth = offsetWidth.Value(Linear.m)
    End Sub

#End Region

    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init
        ' Clear drops the shapes of an earlier Init, so that re-initialising does not stack a
        ' second marker.
        Clear()
        pos = position
        hHit = pos.Geometry.GetComponent(Of hHitGeometry)()
        bearingData = pos.Bearing.GetComponent(Of HitBearingBase)()
        bearingCase = bearingData
        bearingCase3 = TryCast(bearingData, HitBearingCase3)
        ' Example: a component height of 0.25 m gives an offset height of 0.35.
        offsetHeight = hHit.h(Linear.m) + 0.1
        CreateNewGraphic()

    End Sub

    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        ' A name containing "Geometrie" or "Geometry" but not "Before" triggers a full relayout
        ' and stops there; "GeometryBefore" falls through to the HIT_VT_Element check.
        If changedProperty.Contains("Geometrie") OrElse changedProperty.Contains("Geometry") Then
            If Not changedProperty.Contains("Before") Then
                ModifyGraphic()
                SetBounds()
                Return
            End If
        End If
        If changedProperty.Contains("HIT_VT_Element") Then
            ModifyGraphic(changedProperty)
            SetBounds()
        End If
    End Sub

    Private Sub CreateNewGraphic()

        heightOffset = New vp_Polygon(Viewport)
        ' The polygon needs its four points before ModifyGraphic sets them by index 0 to 3.
        heightOffset.CreatePoints(4)
        Add(heightOffset)
        borderLine1 = New vp_Line(Viewport)
        borderLine1.LineStyle = Drawing2D.DashStyle.Solid
        borderLine2 = New vp_Line(Viewport)
        borderLine2.LineStyle = Drawing2D.DashStyle.Solid
        borderLine3 = New vp_Line(Viewport)
        borderLine3.LineStyle = Drawing2D.DashStyle.Solid
        borderLine4 = New vp_Line(Viewport)
        ' Only borderLine4 is dashed here; in the BBASE_UP and BBASE_DOWN layouts it is the edge
        ' away from the origin face.
        borderLine4.LineDashPattern = {5, 5}

        Add(borderLine1)
        Add(borderLine2)
        Add(borderLine3)
        Add(borderLine4)

        ' CRT-398, TFS1545
        m_colorBinding = Nothing
        Dim dr = m_serviceContainer.GetService(Of ColorProxyController)()
        If Not ReferenceEquals(dr, Nothing) Then
            heightOffset.FillColor = dr.InteriorSlabColor
            heightOffset.LineColor = dr.InteriorSlabColor
            ' The one-way binding keeps the fill following InteriorSlabColor after this point; the
            ' line colour is only copied once.
            m_colorBinding = Hardcodet.Util.Dependencies.LambdaBinding.BindOneWay(Function() dr.InteriorSlabColor, Function() heightOffset.FillColor)
        End If

        ModifyGraphic()

    End Sub

    Private Sub ModifyGraphic()
        offsetHeight = hHit.h(Linear.m) + 0.1

        ' Nothing moves while hidden; the next visible call recomputes everything from hHit.
        If Me.Visible Then
            If m_offsetType.Equals(HeightOffsetType.BBASE_UP) Then
                'neu
                heightOffset.SetPoint(0, 0, 0)
                heightOffset.SetPointDelta(1, 0, offsetHeight)
                heightOffset.SetPointDelta(2, offsetWidth, 0)
                heightOffset.SetPointDelta(3, 0, -offsetHeight)

                borderLine1.SetValue(New vp_Point(0, 0), New vp_Point(0, offsetHeight))
                borderLine4.SetValue(New vp_Point(0, offsetHeight), New vp_Point(offsetWidth, offsetHeight))
                borderLine3.SetValue(New vp_Point(offsetWidth, offsetHeight), New vp_Point(offsetWidth, 0))
                borderLine2.SetValue(New vp_Point(offsetWidth, 0), New vp_Point(0, 0))

            ElseIf m_offsetType.Equals(HeightOffsetType.BBASE_DOWN) Then

                ' The rectangle hangs down from y = h by the offset height, so with h 0.25 it
                ' spans y 0.25 to -0.1, with the dashed edge at the bottom.
                heightOffset.SetPoint(0, 0, hHit.h(Linear.m))
                heightOffset.SetPointDelta(1, 0, -offsetHeight)
                heightOffset.SetPointDelta(2, offsetWidth, 0)
                heightOffset.SetPointDelta(3, 0, offsetHeight)

                borderLine1.SetValue(New vp_Point(0, hHit.h(Linear.m)), New vp_Point(0, -offsetHeight + hHit.h(Linear.m)))
                borderLine4.SetValue(New vp_Point(0, -offsetHeight + hHit.h(Linear.m)), New vp_Point(offsetWidth, -offsetHeight + hHit.h(Linear.m)))
                borderLine3.SetValue(New vp_Point(offsetWidth, -offsetHeight + hHit.h(Linear.m)), New vp_Point(offsetWidth, hHit.h(Linear.m)))
                borderLine2.SetValue(New vp_Point(offsetWidth, hHit.h(Linear.m)), New vp_Point(0, hHit.h(Linear.m)))

            ElseIf m_offsetType.Equals(HeightOffsetType.HIT_STORE) Then
                'neu
                offsetHeight = hHit.h(Linear.m) + 0.32
                ' The rectangle is centred on h/2 and extends 0.16 beyond both faces. With h 0.25
                ' the offset height is 0.57, and the span is y 0.41 to -0.16.
                heightOffset.SetPoint(0, 0, hHit.h(Linear.m) / 2 + offsetHeight / 2)
                heightOffset.SetPointDelta(1, 0, -offsetHeight)
                heightOffset.SetPointDelta(2, offsetWidth, 0)
                heightOffset.SetPointDelta(3, 0, offsetHeight)
                ' This makes the top edge dashed as well as borderLine4 at the bottom; the pattern
                ' is not reset when the layout is later redrawn.
                borderLine2.LineDashPattern = {5, 5}
                borderLine1.SetValue(New vp_Point(0, hHit.h(Linear.m) / 2 + offsetHeight / 2), New vp_Point(0, -offsetHeight / 2 + hHit.h(Linear.m) / 2))
                borderLine4.SetValue(New vp_Point(0, -offsetHeight / 2 + hHit.h(Linear.m) / 2), New vp_Point(offsetWidth, -offsetHeight / 2 + hHit.h(Linear.m) / 2))
                borderLine3.SetValue(New vp_Point(offsetWidth, -offsetHeight / 2 + hHit.h(Linear.m) / 2), New vp_Point(offsetWidth, hHit.h(Linear.m) / 2 + offsetHeight / 2))
                borderLine2.SetValue(New vp_Point(offsetWidth, hHit.h(Linear.m) / 2 + offsetHeight / 2), New vp_Point(0, hHit.h(Linear.m) / 2 + offsetHeight / 2))
            End If
        End If

    End Sub

    Private Sub ModifyGraphic(changedProperty As String)

    End Sub

    ''' <summary>
    ''' ModifyGraphic rewrites every corner from origin-based values first, so dx and dy act on a
    ''' fresh layout and do not add up over repeated calls.
    ''' </summary>
    Public Overrides Sub MoveTo(dx As Double, dy As Double)


        If Visible Then
            ModifyGraphic()
            Move(dx, dy)
        End If

    End Sub

    ''' <summary>
    ''' There is no relayout here, so x and y go straight to Move and act on whatever positions the
    ''' shapes already have.
    ''' </summary>
    Public Sub MoveToPoint(x As Double, y As Double)

        If Visible Then

            Move(x, y)
        End If

    End Sub


End Class
