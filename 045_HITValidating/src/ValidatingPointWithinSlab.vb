' Decides whether a point lies on the slab of the current position. Init takes the geometry from
' the view controller's model. Refresh rebuilds a polygon in millimetres for that geometry case,
' and Check tests a point against the last polygon built. Calls must go Init, then Refresh, then
' Check. Refresh needs Geo, and Check sees no later geometry change until Refresh runs again.
Imports HIT.Project
Imports SellaVia.Common
Imports System.Drawing
Imports SellaVia.Measurement
Imports FentaVan.Extensions

''' <summary>
''' Provides functionality for validating a point within the slab
''' </summary>
''' <remarks></remarks>
Public Class ValidatingPointWithinSlab
    Private Geo As Geomentry
    ''' <summary>
    ''' This stays Nothing until Refresh runs. Array.Resize on Nothing allocates a new array.
    ''' </summary>
    Private polygon() As PointF

    Private ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    ''' <summary>
    ''' Initialize the current position and it's geometry object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        Dim locViewContr As IViewController = m_serviceContainer.GetService(Of IViewController)()

        If Not locViewContr Is Nothing Then
            Dim locModel As HitPosition = locViewContr.Model

            If Not locModel Is Nothing Then
                Geo = locModel.Geometry
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refresh the current points of the slab.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Refresh()
        ' Case2, Case3, Case4 and Case6 use four points, Case5 uses six, and the Case1 variants
        ' use none.
        Dim locSlabPointCount = 4 ' Default sheetPoints 'X-Min,X-Max, Y-Min, Y-Max'
        ' The outline is pushed 0.1 mm outward on each side so points on an edge still count as
        ' inside. For example, B = 1000 gives an x range of -0.1 to 1000.1.
        Dim locTolerancesValue As Single = 0.1
        ' Geometry cases not listed here leave the polygon exactly as the previous Refresh left
        ' it.
        Select Case Geo.GeometryCase
            Case "Case1_1", "Case1_2"
                locSlabPointCount = 0
                Array.Resize(Of PointF)(polygon, locSlabPointCount)
            Case "Case2"
                Array.Resize(Of PointF)(polygon, locSlabPointCount)
                Dim locGeo = DirectCast(Geo.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
                ' If the component is missing, the array keeps earlier points, or default (0,0)
                ' points for newly added slots.
                If Not locGeo Is Nothing Then
                    With locGeo
                        ' The polygon is a B by L rectangle, with x along B and y along L, listed
                        ' counter-clockwise from the origin.
                        polygon(0) = New PointF(-locTolerancesValue, -locTolerancesValue)
                        polygon(1) = New PointF(.B(Linear.mm) + locTolerancesValue, -locTolerancesValue)
                        polygon(2) = New PointF(.B(Linear.mm) + locTolerancesValue, .L(Linear.mm) + locTolerancesValue)
                        polygon(3) = New PointF(-locTolerancesValue, .L(Linear.mm) + locTolerancesValue)
                    End With
                End If
            ' These cases only resize to four points and never fill them, so the result is earlier
            ' or default points.
            Case "Case3", "Case4", "Case6"
                Array.Resize(Of PointF)(polygon, locSlabPointCount)
            Case "Case5"
                locSlabPointCount = 6
                Array.Resize(Of PointF)(polygon, locSlabPointCount)
                Dim locGeo = DirectCast(Geo.GetComponent(Of Case5SlabGeometrie), Case5SlabGeometrie)
                If Not locGeo Is Nothing Then
                    With locGeo
                        ' The polygon is an L-shape: the B by L rectangle with its top-left region
                        ' cut away, x below B−Lkx and y above Lky. Example: B=3000, L=2000,
                        ' Lkx=1000, Lky=1200 leaves the point (500, 1500) outside.
                        polygon(0) = New PointF(-locTolerancesValue, -locTolerancesValue)
                        polygon(1) = New PointF(.B(Linear.mm) + locTolerancesValue, -locTolerancesValue)
                        polygon(2) = New PointF(.B(Linear.mm) + locTolerancesValue, .L(Linear.mm) + locTolerancesValue)
                        polygon(3) = New PointF(.B(Linear.mm) - .Lkx(Linear.mm) - locTolerancesValue, .L(Linear.mm) + locTolerancesValue)
                        polygon(4) = New PointF(.B(Linear.mm) - .Lkx(Linear.mm) - locTolerancesValue, .Lky(Linear.mm) + locTolerancesValue)
                        polygon(5) = New PointF(-locTolerancesValue, .Lky(Linear.mm) + locTolerancesValue)
                    End With
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Check validation of point which has been given.
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Check(ByVal x As Double, ByVal y As Double) As Boolean
        ' The doubles are narrowed to single precision for PointF before the test.
        Return SellaVia.ViewGraphic.Geo.PointInPolygon(polygon, New PointF(x, y))
    End Function

End Class
