' Draws a right-angle corner marker made of two child rectangles and lets the viewport treat it as
' one hit-testable element. SetValue places the first rectangle between the given start and end
' points and derives the second rectangle from them. Move, Drive and the colour and line-width
' setters always act on both rectangles, so the two stay alike. Mouse-over and click handling
' register the element with the viewport, so the viewport has to implement IMouseOverHandler and
' IMouseClickHandler. Highlighting repaints the viewport once with a darkened fill.
Imports System.Drawing
Imports System.Windows.Forms
Imports SellaVia
Imports SellaVia.ViewGraphic
Public Class CornerElement
    Inherits vp_PartPicture
    Implements IGraphicHitElement

    Private _allowHightlighting As Boolean
    Private _allowMouseOver As Boolean
    Private _allowMouseClick As Boolean
    Private _ID As String

    ''' <summary>
    ''' The first rectangle spans the SetValue start and end points, and its colours and line width
    ''' are the ones the getters report.
    ''' </summary>
    Private _XRectangle As vp_RectangleP
    Private _YRectangle As vp_RectangleP

    Public ReadOnly Property CenterPoint As vp_Point Implements IGraphicHitElement.CenterPoint
        Get
            ' Walks half the distance from the X rectangle's Point(1) towards the Y rectangle's
            ' Point(1), which gives the point halfway between the two.
            Return Geo.GetPointOnLineWithDistance(Me._XRectangle.Point(1), Me._YRectangle.Point(1), Geo.Distance(Me._XRectangle.Point(1), Me._YRectangle.Point(1)) / 2)
        End Get
    End Property

    Public Property allowHightlighting As Boolean Implements IGraphicHitElement.allowHightlighting
        Get
            Return Me._allowHightlighting
        End Get
        Set(value As Boolean)
            Me._allowHightlighting = value


        End Set
    End Property

    Public Property allowMouseOver As Boolean Implements IGraphicHitElement.allowMouseOver
        Get
            Return Me._allowMouseOver
        End Get
        Set(value As Boolean)
            ' Registration changes only when the value changes, so repeated assignments never add
            ' the element to the handler twice. DirectCast throws if the viewport does not
            ' implement IMouseOverHandler.
            If Me._allowMouseOver <> value Then
                Me._allowMouseOver = value
                With DirectCast(Me.Viewport, IMouseOverHandler)
                    If Me._allowMouseOver Then
                        .Add(Me)
                    Else
                        .Remove(Me)
                    End If
                End With

            End If
        End Set
    End Property

    Public Property ID As String Implements IGraphicHitElement.ID
        Get
            Return Me._ID
        End Get
        Set(value As String)
            Me._ID = value
        End Set
    End Property

    Public Function MouseOver(e As MouseEventArgs) As Boolean Implements IGraphicHitElement.MouseOver
        ' Or evaluates both hit tests, and the corner counts as hovered when the mouse is over
        ' either rectangle.
        Return Me._XRectangle.IsMouseOver(e) Or Me._YRectangle.IsMouseOver(e)
    End Function

    Public Sub SetHightLighting(g As Graphics, hightLighting As Boolean) Implements IGraphicHitElement.SetHightLighting
        If hightLighting Then
            ' The fill is darkened to 90 % per channel (R 200 becomes 180) for one repaint and
            ' then restored, so the stored colour stays the same. The saved colour comes from the
            ' X rectangle and is written back to both rectangles.
            Dim originalFillColor = Me.FillColor

            Me.FillColor = System.Drawing.Color.FromArgb(Me.FillColor.R * 0.9, Me.FillColor.G * 0.9, Me.FillColor.B * 0.9)
            Viewport.Refresh()
            Me.FillColor = originalFillColor
        Else
            ' Repainting with the unchanged colour removes the highlight.
            Viewport.Refresh()
        End If
    End Sub

    Public Overloads Property Tag As Object Implements IGraphicHitElement.Tag
        Get
            Return MyBase.Tag
        End Get
        Set(value As Object)
            MyBase.Tag = value
        End Set
    End Property
    ''' <summary>
    ''' Gibt an, ob der Mausklick zur Markierung des Bauteil führt.
    ''' </summary>
    ''' <returns>True, wenn der Mausklick zur Markierung des Bauteil führt, andernfalls False.</returns>
    Public Property allowMouseClick As Boolean Implements IGraphicHitElement.allowMouseClick
        Get
            Return Me._allowMouseClick
        End Get
        Set(value As Boolean)
            ' As with allowMouseOver, the element is added or removed only on a real change, and
            ' the viewport must implement IMouseClickHandler.
            If Me._allowMouseClick <> value Then
                Me._allowMouseClick = value

                With DirectCast(Me.Viewport, IMouseClickHandler)
                    If Me._allowMouseClick Then
                        .Add(Me)
                    Else
                        .Remove(Me)
                    End If
                End With

            End If
        End Set
    End Property

    Public Sub SetValue(AX As Double, AY As Double, EX As Double, EY As Double) Implements IGraphicHitElement.SetValue
        Me._XRectangle.SetValue(AX, AY, EX, EY)
        ' The second rectangle starts where the first ends, and its far point is (EX - (EY - AY),
        ' AY + (EX - AX)). For example, A (0,0) and E (10,0) give a second rectangle from (10,0)
        ' to (10,10), so the two form an L.
        Me._YRectangle.SetValue(EX, EY, EX - (EY - AY), AY + (EX - AX))
    End Sub

    Public Sub New(viewPort As vp_Viewport)
        ' Viewport is set first because the allowMouseOver and allowMouseClick setters cast it to
        ' the handler interfaces.
        Me.Viewport = viewPort

        Me._XRectangle = New vp_RectangleP
        Me._YRectangle = New vp_RectangleP


        ' Both rectangles become parts of this picture, and the properties below forward to them.
        MyBase.Add(Me._XRectangle)
        MyBase.Add(Me._YRectangle)
    End Sub




    ''' <summary>
    ''' Shadows the base property. It reads the X rectangle only and writes both rectangles, so they
    ''' keep one colour.
    ''' </summary>
    Public Overloads Property FillColor As System.Drawing.Color Implements IGraphicHitElement.FillColor
        Get
            Return Me._XRectangle.FillColor
        End Get
        Set(value As System.Drawing.Color)
            Me._XRectangle.FillColor = value
            Me._YRectangle.FillColor = value
        End Set
    End Property

    Public Overloads Property LineColor As System.Drawing.Color Implements IGraphicHitElement.LineColor
        Get
            Return Me._XRectangle.LineColor
        End Get
        Set(value As System.Drawing.Color)
            Me._XRectangle.LineColor = value
            Me._YRectangle.LineColor = value
        End Set
    End Property

    Public Overloads Property LineWidthScreen As Single Implements IGraphicHitElement.LineWidthScreen
        Get
            Return Me._XRectangle.LineWidth.Screen
        End Get
        Set(value As Single)
            Me._XRectangle.LineWidth.Screen = value
            Me._YRectangle.LineWidth.Screen = value

        End Set
    End Property
    ''' <summary>
    ''' The same point and angle go to both rectangles, so the corner turns as one piece.
    ''' </summary>
    Public Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double) Implements IGraphicHitElement.Drive

        Me._XRectangle.Drive(DrivePoint, Angle)
        Me._YRectangle.Drive(DrivePoint, Angle)


    End Sub
    Public Sub Move(ByVal dx As Double, ByVal dy As Double) Implements IGraphicHitElement.Move
        Me._XRectangle.Move(dx, dy)
        Me._YRectangle.Move(dx, dy)
    End Sub
End Class
