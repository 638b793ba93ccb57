' Two marking pictures, each drawing a number centred in a small white, black-outlined shape with
' a second text beside it, then shifting the whole picture to the requested spot. PositionMarking
' uses a circle whose radius can be set; LayingSectionMarking uses a box of fixed width and
' height. Both read Viewport.Font, so Viewport must be set before SetValues is called. Each call
' adds new children and does not replace those from an earlier call.
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports FentaVan.Extensions
Imports SellaVia.Math.Geometry

Public Class PositionMarking
    Inherits vp_PartPicture
    Implements IMarking

    ''' <summary>
    ''' Default radius, used unless the second constructor supplies one; the derived marking with a
    ''' leader line reads it too.
    ''' </summary>
    Protected radius As Double = 0.07500000000000001

    Public Sub New()

    End Sub

    Public Sub New(radius As Double)
        Me.radius = radius
    End Sub

    Public Overloads Sub SetValues(insertPoint As vp_Point, posNumber As String, posMarking As String) Implements IMarking.SetValues
        SetValues(insertPoint.X, insertPoint.Y, posNumber, posMarking)

    End Sub

    Public Overloads Sub SetValues(x As Double, y As Double, posNumber As String, posMarking As String) Implements IMarking.SetValues
        Dim locCirlce = New vp_Circle
        Add(locCirlce)
        locCirlce.SetValue(0, 0, radius)

        locCirlce.FillColor = Color.White
        locCirlce.LineColor = Color.Black

        Dim locNumberText = New vp_Text
        Add(locNumberText)
        locNumberText.SetValue(0, 0, posNumber, Viewport.Font)
        locNumberText.HorizontalAlignment = StringAlignment.Center
        locNumberText.VerticalAlignment = StringAlignment.Center

        Dim locMarkingText = New vp_Text
        Add(locMarkingText)
        ' The marking text starts at 2 × radius, one radius beyond the circle's right edge.
        locMarkingText.SetValue(2 * radius, 0, posMarking, Viewport.Font)
        locMarkingText.VerticalAlignment = StringAlignment.Center

        ' Shifting by x + radius puts the circle's left edge at x. For x=1 and radius 0.075, the
        ' centre lands at 1.075 and the marking text starts at 1.225.
        Move(x + radius, y)

    End Sub
End Class

Public Class LayingSectionMarking
    Inherits vp_PartPicture
    Implements IMarking


    ''' <summary>
    ''' Fixed box size shared with LayingSectionMarkingWithReference; no constructor changes it.
    ''' </summary>
    Protected width As Double = 0.1
    Protected height As Double = 0.1

    Public Sub New()

    End Sub

    Public Overloads Sub SetValues(insertPoint As vp_Point, posNumber As String, posMarking As String)
        SetValues(insertPoint.X, insertPoint.Y, posNumber, posMarking)
    End Sub

    Public Overloads Sub SetValues(x As Double, y As Double, posNumber As String, posMarking As String)
        Dim locRectangle = New vp_Rectangle
        Add(locRectangle)
        locRectangle.SetValue(0, 0, width, height)


        locRectangle.FillColor = Color.White
        locRectangle.LineColor = Color.Black
        Dim locNumberText = New vp_Text
        Add(locNumberText)
        locNumberText.SetValue(0, 0, posNumber, Viewport.Font)
        locNumberText.HorizontalAlignment = StringAlignment.Center
        locNumberText.VerticalAlignment = StringAlignment.Center
        Dim locMarkingText = New vp_Text
        Add(locMarkingText)
        ' The marking text is offset by 2 × height in x, which matches twice the width only while
        ' the two are equal.
        locMarkingText.SetValue(2 * height, 0, posMarking, Viewport.Font)
        locMarkingText.VerticalAlignment = StringAlignment.Center

        ' The whole picture shifts by one box size in both directions; with the defaults, a call
        ' with (0,0) moves it by (0.1,0.1).
        Move(x + width, y + height)

    End Sub

    Public Overloads Sub SetValues1(x As Double, y As Double, posNumber As String, posMarking As String) Implements IMarking.SetValues
    End Sub

    Public Overloads Sub SetValues1(insertPoint As vp_Point, posNumber As String, posMarking As String) Implements IMarking.SetValues
    End Sub


End Class
