' Wraps a viewport rectangle as a hit element that can be highlighted, hovered and clicked. Most
' members pass straight through to the base rectangle. The mouse flags register or unregister the
' rectangle with the viewport's hover and click handlers, and highlighting briefly darkens the
' fill.
Imports SellaVia.ViewGraphic

Public Class RectangleElement
    Inherits vp_RectangleP
    Implements IGraphicHitElement

    Private _allowHightlighting As Boolean
    Private _allowMouseOver As Boolean
    Private _allowMouseClick As Boolean
    Private _ID As String

    ''' <summary>
    ''' Midpoint of the diagonal from point 0 to point 2, found as the point half the diagonal's
    ''' length along it. For corners (0,0) and (4,2), the diagonal is about 4.47, so the point lies
    ''' 2.24 along it, at (2,1).
    ''' </summary>
    Public ReadOnly Property CenterPoint As vp_Point Implements IGraphicHitElement.CenterPoint
        Get
            Return Geo.GetPointOnLineWithDistance(MyBase.Point(0), MyBase.Point(2), Geo.Distance(MyBase.Point(0), MyBase.Point(2)) / 2)
        End Get
    End Property

    Public Property allowHightlighting As Boolean Implements IGraphicHitElement.allowHightlighting
        Get
            Return _allowHightlighting
        End Get
        Set(value As Boolean)
            _allowHightlighting = value
        End Set
    End Property

    ''' <summary>
    ''' The handler changes only when the value does, so repeated sets do not add the rectangle
    ''' twice. The rectangle must already belong to a viewport, because that viewport is used as the
    ''' hover handler.
    ''' </summary>
    Public Property allowMouseOver As Boolean Implements IGraphicHitElement.allowMouseOver
        Get
            Return _allowMouseOver
        End Get
        Set(value As Boolean)
            If _allowMouseOver <> value Then
                _allowMouseOver = value
                Dim handler As IMouseOverHandler = Me.Viewport
                If _allowMouseOver Then
                    handler.Add(Me)
                Else
                    handler.Remove(Me)
                End If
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

    Public Function MouseOver(e As MouseEventArgs) As Boolean Implements IGraphicHitElement.MouseOver
        Return Me.IsMouseOver(e)
    End Function

    ''' <summary>
    ''' Scales each fill channel to 90%, so (200,100,50) becomes (180,90,45). It refreshes, then
    ''' restores the stored colour right after the refresh call. FromArgb with three channels gives
    ''' full opacity. Without highlighting, the viewport is only refreshed.
    ''' </summary>
    Public Sub SetHightLighting(g As Graphics, hightLighting As Boolean) Implements IGraphicHitElement.SetHightLighting
        If hightLighting Then
            Dim oldColor As Color = FillColor
            FillColor = Color.FromArgb(CInt(FillColor.R * 0.9), CInt(FillColor.G * 0.9), CInt(FillColor.B * 0.9))
            Me.Viewport.Refresh()
            FillColor = oldColor
            Exit Sub
        End If
        Me.Viewport.Refresh()
    End Sub

    ''' <summary>
    ''' Shadows the base Tag so the interface member maps onto the same stored value.
    ''' </summary>
    Public Shadows Property Tag As Object Implements IGraphicHitElement.Tag
        Get
            Return MyBase.Tag
        End Get
        Set(value As Object)
            MyBase.Tag = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as allowMouseOver, but it registers with the viewport's click handler.
    ''' </summary>
    Public Property allowMouseClick As Boolean Implements IGraphicHitElement.allowMouseClick
        Get
            Return _allowMouseClick
        End Get
        Set(value As Boolean)
            If _allowMouseClick <> value Then
                _allowMouseClick = value
                Dim handler As IMouseClickHandler = Me.Viewport
                If _allowMouseClick Then
                    handler.Add(Me)
                Else
                    handler.Remove(Me)
                End If
            End If
        End Set
    End Property

    Public Sub SetValue(AX As Double, AY As Double, EX As Double, EY As Double) Implements IGraphicHitElement.SetValue
        MyBase.SetValue(AX, AY, EX, EY)
    End Sub

    ''' <summary>
    ''' Re-exposes the base fill for the interface; SetHightLighting reads and restores the colour
    ''' through this property.
    ''' </summary>
    Public Property FillColor As Color Implements IGraphicHitElement.FillColor
        Get
            Return MyBase.FillColor
        End Get
        Set(value As Color)
            MyBase.FillColor = value
        End Set
    End Property

    Public Property LineColor As Color Implements IGraphicHitElement.LineColor
        Get
            Return MyBase.LineColor
        End Get
        Set(value As Color)
            MyBase.LineColor = value
        End Set
    End Property

    Public Property LineWidthScreen As Single Implements IGraphicHitElement.LineWidthScreen
        Get
            Return MyBase.LineWidth.Screen
        End Get
        Set(value As Single)
            MyBase.LineWidth.Screen = value
        End Set
    End Property

    Public Sub Drive(DrivePoint As vp_Point, Angle As Double) Implements IGraphicHitElement.Drive
        MyBase.Drive(DrivePoint, Angle)
    End Sub

    Public Sub Move(dx As Double, dy As Double) Implements IGraphicHitElement.Move
        MyBase.Move(dx, dy)
    End Sub
End Class
