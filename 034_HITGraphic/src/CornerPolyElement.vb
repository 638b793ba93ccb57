' Draws an L-shaped six-corner polygon inside a viewport and lets the viewport hit-test it,
' highlight it and move it. Colours, line width, movement and rotation are passed straight to the
' one polygon, which is the only state that holds geometry. Turning mouse-over or mouse-click on
' or off registers or unregisters the element with the owning viewport, which is cast to the
' matching handler interface. The constructor must run first, because it sets Viewport and creates
' the polygon. SetValue then supplies the corners that CenterPoint and hit-testing depend on.
Imports SellaVia.Math.Geometry
Imports SellaVia.ViewGraphic

''' <summary>
''' Eckpolygon (Die Schlosselemente für die Kopfplatte)
''' </summary>
Public Class CornerPolyElement
    Inherits vp_PartPicture
    Implements IGraphicHitElement

    ''' <summary>
    ''' Walks half the distance from polygon point 1 toward point 4, giving the midpoint of those
    ''' two corners; SetValue must already have added the points.
    ''' </summary>
    Public ReadOnly Property CenterPoint As vp_Point Implements IGraphicHitElement.CenterPoint
        Get
            Return Geo.GetPointOnLineWithDistance(_Polygon.Point(1), _Polygon.Point(4), Geo.Distance(_Polygon.Point(1), _Polygon.Point(4)) / 2)
        End Get
    End Property

    Private _allowHightlighting As Boolean
    Private _allowMouseOver As Boolean
    Private _allowMouseClick As Boolean
    Private _ID As String

    Private _Polygon As vp_Polygon

    Public Property allowHightlighting As Boolean Implements IGraphicHitElement.allowHightlighting
        Get
            Return _allowHightlighting
        End Get
        Set(value As Boolean)
            _allowHightlighting = value
        End Set
    End Property

    Public Property allowMouseOver As Boolean Implements IGraphicHitElement.allowMouseOver
        Get
            Return _allowMouseOver
        End Get
        Set(value As Boolean)
            ' The early return on an unchanged value keeps the element from being added to the
            ' handler twice, or removed when it was never added.
            If _allowMouseOver = value Then Return
            _allowMouseOver = value
            ' The assignment casts the viewport to IMouseOverHandler at run time, so the owning
            ' viewport has to implement that interface.
            Dim con As IMouseOverHandler = Viewport
            If _allowMouseOver Then
                con.Add(Me)
            Else
                con.Remove(Me)
            End If
        End Set
    End Property

    Public Property ID As String Implements IGraphicHitElement.ID
        Get
            Return _ID
        End Get
        Set(value As String)
            _ID = value
        End Set
    End Property

    Public Function MouseOver(e As System.Windows.Forms.MouseEventArgs) As Boolean Implements IGraphicHitElement.MouseOver
        Return _Polygon.IsMouseOver(e)
    End Function

    ''' <summary>
    ''' Highlighting scales each channel to 90% (R 200 becomes 180), repaints while that darker fill
    ''' is set, then restores the stored colour. FillColor therefore never keeps the darkened value.
    ''' The three-argument FromArgb returns a fully opaque colour.
    ''' </summary>
    Public Sub SetHightLighting(g As System.Drawing.Graphics, hightLighting As Boolean) Implements IGraphicHitElement.SetHightLighting
        If hightLighting Then
            Dim Col = FillColor
            FillColor = Color.FromArgb(FillColor.R * 0.9, FillColor.G * 0.9, FillColor.B * 0.9)
            Viewport.Refresh()
            FillColor = Col
        Else
            ' The fill was already restored after highlighting, so a plain repaint removes the
            ' darkening.
            Viewport.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Re-exposes the base picture's Tag so that it satisfies the interface member.
    ''' </summary>
    Public Shadows Property Tag As Object Implements IGraphicHitElement.Tag
        Get
            Return MyBase.Tag
        End Get
        Set(value As Object)
            MyBase.Tag = value
        End Set
    End Property

    Public Property allowMouseClick As Boolean Implements IGraphicHitElement.allowMouseClick
        Get
            Return _allowMouseClick
        End Get
        Set(value As Boolean)
            If _allowMouseClick = value Then Return
            _allowMouseClick = value
            ' Same pattern as allowMouseOver: the viewport must implement IMouseClickHandler for
            ' this cast to succeed.
            Dim con As IMouseClickHandler = Viewport
            If _allowMouseClick Then
                con.Add(Me)
            Else
                con.Remove(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Viewport is set before the polygon is created, and the polygon is added as a child so that
    ''' it is drawn as part of this picture.
    ''' </summary>
    Public Sub New(ownerViewport As vp_Viewport)
        Me.Viewport = ownerViewport
        _Polygon = New vp_Polygon
        Add(_Polygon)
    End Sub

    ''' <summary>
    ''' Corner trace for AX=0, AY=0, EX=10, EY=2: (0,0), (10,0), (10,10), (8,10), (8,2), (0,2). This
    ''' is an EX-by-EX square with a leg of thickness EY along its bottom and right sides.
    ''' </summary>
    Public Sub SetValue(AX As Double, AY As Double, EX As Double, EY As Double) Implements IGraphicHitElement.SetValue
        _Polygon.NewPoint(AX, AY)
        _Polygon.NewPointDelta(EX, 0)
        _Polygon.NewPointDelta(0, EX)
        _Polygon.NewPointDelta(-EY, 0)
        _Polygon.NewPointDelta(0, -EX + EY)
        _Polygon.NewPointDelta(-EX + EY, 0)
    End Sub

    Public Property FillColor As System.Drawing.Color Implements IGraphicHitElement.FillColor
        Get
            Return _Polygon.FillColor
        End Get
        Set(value As System.Drawing.Color)
            _Polygon.FillColor = value
        End Set
    End Property

    Public Property LineColor As System.Drawing.Color Implements IGraphicHitElement.LineColor
        Get
            Return _Polygon.LineColor
        End Get
        Set(value As System.Drawing.Color)
            _Polygon.LineColor = value
        End Set
    End Property

    Public Property LineWidthScreen As Single Implements IGraphicHitElement.LineWidthScreen
        Get
            Return _Polygon.LineWidth.Screen
        End Get
        Set(value As Single)
            _Polygon.LineWidth.Screen = value
        End Set
    End Property


    ''' <summary>
    ''' Only the polygon is rotated or moved, not the picture as a whole.
    ''' </summary>
    Public Sub Drive(DrivePoint As vp_Point, Angle As Double) Implements IGraphicHitElement.Drive
        _Polygon.Drive(DrivePoint, Angle)
    End Sub

    Public Overloads Sub Move(dx As Double, dy As Double) Implements IGraphicHitElement.Move
        _Polygon.Move(dx, dy)
    End Sub
End Class
