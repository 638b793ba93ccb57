' Draws a cut wall for a HIT position as two polygons: an outline 1.2 wide and as tall as the
' geometry height h, with a 0.25 by 0.3 notch below its base, and a block of the same size on top.
' The LEFT variant puts the notch and block at the right edge, and RIGHT puts them at the left
' edge. Init reads the hHitGeometry component and builds both polygons; Modify then redraws them
' for geometry changes, or draws a profiled outline for HIT_VT_Element. Coordinates are in metres,
' and millimetre details go through LinearMeasure.
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Project
Imports HIT.Data.Graphic
Imports FentaVan.Extensions
Imports LinearMeasure = SellaVia.Measurement.MeasurementBase(Of SellaVia.Measurement.Linear, SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Linear))


Public Class CutWall
    Inherits vp_PartPicture
    Implements IHITGraphic

    Public Enum ELocation
        LEFT
        RIGHT
    End Enum



    Private pos As HitPosition = Nothing
    ''' <summary>
    ''' Set only by Init. Every redraw reads its height h in metres, so Init must run before Modify
    ''' or MoveTo.
    ''' </summary>
    Private hHit As hHitGeometry
    Private location As ELocation

    Private wall As vp_Polygon
    Private wallTop As vp_Polygon

    Private vtWall As vp_Polygon

    ''' <summary>
    ''' Must equal 0.95 + wallBlockWidth (0.25). The 0.95 literals below depend on this.
    ''' </summary>
    Private Const wallWidth As Double = 1.2
    ''' <summary>
    ''' The notch under the wall base and the wallTop block on top share these two sizes.
    ''' </summary>
    Private Const wallBlockHeight As Double = 0.3
    Private Const wallBlockWidth As Double = 0.25

    Private ReadOnly m_serviceContainer As IServiceProvider


    Private m_colorBinding As Hardcodet.Util.Dependencies.LambdaBinding


    Public Sub New(serviceContainer As IServiceProvider, _Viewport As vp_Viewport, location As ELocation)
        MyBase.New(_Viewport)
        ' A null container is rejected here, because CreateNewGraphic later resolves the color
        ' controller from it.
        Me.m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        Me.location = location
    End Sub


    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init
        ' Clearing first stops a repeated Init from adding a second wall and wallTop beside the
        ' old ones.
        Me.Clear()
        pos = position
        hHit = pos.Geometry.GetComponent(Of hHitGeometry)

        CreateNewGraphic()

    End Sub

    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        ' This branch exits after redrawing, so a name that also contains HIT_VT_Element gets only
        ' the plain outline. Names containing "Before" fall through to the next check.
        If changedProperty.Contains("Geometrie") OrElse changedProperty.Contains("Geometry") Then
            If Not changedProperty.Contains("Before") Then
                ModifyGraphic()
                SetBounds()
                Exit Sub
            End If
        End If
        ' Contains lets variants through this test, but the overload called below acts only on the
        ' exact name.
        If changedProperty.Contains("HIT_VT_Element") Then
            ModifyGraphic(changedProperty)
            SetBounds()
        End If

    End Sub

    Private Sub CreateNewGraphic()
        '' Wand

        wall = New vp_Polygon(Viewport)
        wall.CreatePoints(7)
        Add(wall)

        Dim dt As ColorProxyController = Nothing
        m_colorBinding = Nothing

        ' Without a controller, the wall keeps its default fill and m_colorBinding stays Nothing.
        dt = m_serviceContainer.GetService(Of ColorProxyController)()
        If Not Object.ReferenceEquals(dt, Nothing) Then

            wall.FillColor = dt.SlabColor

            ' The wall first takes SlabColor, then this one-way binding pushes InteriorSlabColor
            ' into wall.FillColor. wallTop is not bound.
            m_colorBinding = Hardcodet.Util.Dependencies.LambdaBinding.BindOneWay(
                Function() dt.InteriorSlabColor, Function() wall.FillColor)
        End If

        wallTop = New vp_Polygon(Viewport)
        wallTop.CreatePoints(4)
        Add(wallTop)


        ModifyGraphic()

    End Sub

    ''' <summary>
    ''' Traced for LEFT with h = 2.5: (0,0), (0.95,0), (0.95,-0.3), (1.2,-0.3), (1.2,0), (1.2,2.5),
    ''' (0,2.5). The horizontal steps 0.95 + 0.25 - 1.2 sum to zero.
    ''' </summary>
    Private Sub ModifyGraphic()
        If Visible = False Then Exit Sub

        ' The profiled overload appends a different number of points, so the wall is reset to
        ' seven before SetPoint indexes into it.
        wall.Clear()
        wall.CreatePoints(7)

        Select Case location
            Case ELocation.LEFT
                wall.SetPoint(0, 0.0#, 0.0#)
                wall.SetPointDelta(1, 0.95, 0)
                wall.SetPointDelta(2, 0, -wallBlockHeight)
                wall.SetPointDelta(3, wallBlockWidth, 0)
                wall.SetPointDelta(4, 0, wallBlockHeight)
                wall.SetPointDelta(5, 0, hHit.h(Linear.m))
                wall.SetPointDelta(6, -wallWidth, 0)

                wallTop.SetPoint(0, 0.0#, 0.0#)
                wallTop.SetPointDelta(1, 0, wallBlockHeight)
                wallTop.SetPointDelta(2, wallBlockWidth, 0)
                wallTop.SetPointDelta(3, 0, -wallBlockHeight)
                ' wallTop is rebuilt from the origin and then moved, so it sits at (0.95, h) on
                ' LEFT and at (0, h) on RIGHT, in line with the notch.
                wallTop.Move(0.95, hHit.h(Linear.m))

            Case ELocation.RIGHT
                wall.SetPoint(0, 0.0#, 0.0#)
                wall.SetPointDelta(1, 0, -wallBlockHeight)
                wall.SetPointDelta(2, wallBlockWidth, 0)
                wall.SetPointDelta(3, 0, wallBlockHeight)
                wall.SetPointDelta(4, 0.95, 0)
                wall.SetPointDelta(5, 0, hHit.h(Linear.m))
                wall.SetPointDelta(6, -wallWidth, 0)

                wallTop.SetPoint(0, 0.0#, 0.0#)
                wallTop.SetPointDelta(1, 0, wallBlockHeight)
                wallTop.SetPointDelta(2, wallBlockWidth, 0)
                wallTop.SetPointDelta(3, 0, -wallBlockHeight)
                wallTop.Move(0, hHit.h(Linear.m))
        End Select
    End Sub

    Private Sub ModifyGraphic(changedProperty As String)
        ' Only the exact name redraws.
        If (changedProperty <> "HIT_VT_Element") Then Exit Sub
        If Visible = False Then Exit Sub

        wall.Clear()

        Dim pp As vp_Point = New vp_Point
        Dim dz As Double
        Dim ddR As Double = LinearMeasure.Convert(25 / 10.0, Linear.mm, Linear.m)
        dz = hHit.h(Linear.m) - LinearMeasure.Convert(154.5, Linear.mm, Linear.m)


        Select Case location
            Case ELocation.LEFT
                wall.NewPoint(0, 0)
                wall.NewPointDelta(0, hHit.h(Linear.m))
                wall.NewPointDelta(wallWidth + LinearMeasure.Convert(31, Linear.mm, Linear.m), 0)
                ' Traced for LEFT: the drop reaches (1.231, 0.152). After the curve, the steps
                ' reach (1.26, 0.132), (1.26, 0.107), (1.25, 0.107), (1.25, 0.0995), (1.229,
                ' 0.0995), (1.2, 0.0475) and (1.2, 0). The millimetre details therefore end back
                ' at the wall's right edge.
                wall.NewPointDelta(0, -dz - LinearMeasure.Convert(2.5, Linear.mm, Linear.m))

                pp = wall.LastPoint
                wall.CreateCurve(ddR, 0, 58, 20)
                wall.NewPoint(pp.X + LinearMeasure.Convert(29, Linear.mm, Linear.m), pp.Y - LinearMeasure.Convert(22.5, Linear.mm, Linear.m) + ddR)

                wall.NewPointDelta(0, -LinearMeasure.Convert(25, Linear.mm, Linear.m))
                wall.NewPointDelta(LinearMeasure.Convert(-10, Linear.mm, Linear.m), 0)
                wall.NewPointDelta(0, LinearMeasure.Convert(-7.5, Linear.mm, Linear.m))
                wall.NewPointDelta(LinearMeasure.Convert(-21, Linear.mm, Linear.m), 0)
                wall.NewPointDelta(LinearMeasure.Convert(-29, Linear.mm, Linear.m), LinearMeasure.Convert(-52, Linear.mm, Linear.m))
                wall.NewPointDelta(0, -LinearMeasure.Convert(47.5, Linear.mm, Linear.m))


                ' The notch is then drawn leftward, and the path ends at (0,0), where it started.
                wall.NewPointDelta(0, -wallBlockHeight)
                wall.NewPointDelta(-wallBlockWidth, 0)
                wall.NewPointDelta(0, wallBlockHeight)
                wall.NewPointDelta(-(wallWidth - wallBlockWidth), 0)

                wallTop.SetPoint(0, 0.0#, 0.0#)
                wallTop.SetPointDelta(1, 0, wallBlockHeight)
                wallTop.SetPointDelta(2, wallBlockWidth, 0)
                wallTop.SetPointDelta(3, 0, -wallBlockHeight)
                wallTop.Move(0.95, hHit.h(Linear.m))

            Case ELocation.RIGHT

                wall.NewPoint(0, 0)
                wall.NewPointDelta(0, -wallBlockHeight)
                wall.NewPointDelta(wallBlockWidth, 0)
                wall.NewPointDelta(0, wallBlockHeight)
                wall.NewPointDelta((wallWidth - wallBlockWidth), 0)
                wall.NewPointDelta(0, hHit.h(Linear.m))

                wall.NewPointDelta(-wallWidth - LinearMeasure.Convert(31, Linear.mm, Linear.m), 0)
                ' Mirrored in x: the drop reaches (-0.031, 0.152).
                wall.NewPointDelta(0, -dz - LinearMeasure.Convert(2.5, Linear.mm, Linear.m))

                pp = wall.LastPoint
                wall.CreateCurve(-ddR, 0, -58, 20)
                wall.NewPoint(pp.X - LinearMeasure.Convert(29, Linear.mm, Linear.m), pp.Y - LinearMeasure.Convert(22.5, Linear.mm, Linear.m) + ddR)
                wall.NewPointDelta(0, -LinearMeasure.Convert(25, Linear.mm, Linear.m))
                wall.NewPointDelta(LinearMeasure.Convert(10, Linear.mm, Linear.m), 0)
                wall.NewPointDelta(0, LinearMeasure.Convert(-7.5, Linear.mm, Linear.m))
                wall.NewPointDelta(LinearMeasure.Convert(21, Linear.mm, Linear.m), 0)

                ' This step ends at (0, 0.0475), directly above the starting point.
                wall.NewPointDelta(LinearMeasure.Convert(29, Linear.mm, Linear.m), LinearMeasure.Convert(-52, Linear.mm, Linear.m))


                wallTop.SetPoint(0, 0.0#, 0.0#)
                wallTop.SetPointDelta(1, 0, wallBlockHeight)
                wallTop.SetPointDelta(2, wallBlockWidth, 0)
                wallTop.SetPointDelta(3, 0, -wallBlockHeight)
                wallTop.Move(0, hHit.h(Linear.m))

        End Select

    End Sub

    ''' <summary>
    ''' MoveTo first rebuilds the plain outline from the origin, so any HIT_VT_Element profile is
    ''' replaced before the shift is applied.
    ''' </summary>
    Public Overrides Sub MoveTo(dx As Double, dy As Double)
        If Visible = False Then Exit Sub
        ModifyGraphic()
        MyBase.Move(dx, dy)
    End Sub

    ''' <summary>
    ''' MoveToPoint moves the current points without rebuilding them, so the shape stays as it is,
    ''' profile included.
    ''' </summary>
    Public Sub MoveToPoint(x As Double, y As Double)
        If Visible = False Then Exit Sub
        MyBase.Move(x, y)
    End Sub


End Class
