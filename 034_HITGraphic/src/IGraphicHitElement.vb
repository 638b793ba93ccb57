''' <summary>
''' Defines a clickable graphic element that is placed by two coordinate pairs, has fill colour,
''' line colour and screen line width, exposes a centre point, and can be shifted or driven about a
''' point through an angle.
''' </summary>
Friend Interface IGraphicHitElement
    Inherits SellaVia.ViewGraphic.IMouseClick

    Sub SetValue(ByVal AX As Double, ByVal AY As Double, ByVal EX As Double, ByVal EY As Double)


    ''' <summary>
    ''' Füllfarbe
    ''' </summary>
    Property FillColor() As System.Drawing.Color

    ''' <summary>
    ''' Linienfarbe
    ''' </summary>
    Property LineColor() As System.Drawing.Color

    ''' <summary>
    ''' Linienweite
    ''' </summary>
    Property LineWidthScreen() As Single

    ReadOnly Property CenterPoint() As SellaVia.ViewGraphic.vp_Point

    Sub Move(ByVal dx As Double, ByVal dy As Double)

    Sub Drive(ByVal DrivePoint As SellaVia.ViewGraphic.vp_Point, ByVal Angle As Double)

End Interface
