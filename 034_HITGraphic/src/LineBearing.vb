' Builds the drawn symbol of a line bearing out of plain lines and keeps its start and end points
' in step with that drawing. SetValue clears the picture and draws the symbol from the origin
' along the x axis, with the start-to-end distance as its length. It then turns the symbol by the
' start-to-end angle and shifts it onto the start point. Move, Drive and Mirror first transform
' the child lines through the base class, then the two stored points, and then recompute the
' bounds from the line ends.
Imports SellaVia
Imports SellaVia.ViewGraphic
Imports HIT.Project

''' <summary>
''' Lagerung für Balken
''' </summary>
<Serializable>
Public Class LineBearing
    Inherits vp_PartPicture

#Region "Attributes"
    ''' <summary>
    ''' The default is Hinged, for which SetValue adds no lines.
    ''' </summary>
    Private _SupportType As SupportType = Project.SupportType.Hinged
#End Region 'Attributes

#Region "Properties"
    ''' <summary>
    ''' Startpunkt
    ''' </summary>
    Public ReadOnly Property Startpoint() As VP_Point
        Get
            Return _Startpoint
        End Get
    End Property
    ''' <summary>
    ''' Changed in place by SetValue and by the Move, Drive and Mirror overrides.
    ''' </summary>
    Private _Startpoint As New VP_Point

    ''' <summary>
    ''' Endpunkt
    ''' </summary>
    Public ReadOnly Property Endpoint() As VP_Point
        Get
            Return _Endpoint
        End Get
    End Property
    Private _Endpoint As New VP_Point

    ''' <summary>
    ''' Lagerungsart
    ''' </summary>
    Public ReadOnly Property SupportType() As SupportType
        Get
            Return Me._SupportType
        End Get
    End Property
#End Region 'Properties

#Region "Constructors"
    ''' <summary>
    ''' Konstruktor für Linien-Lagerung
    ''' </summary>
    Public Sub New(ByVal viewPort As VP_Viewport)
        Me.Viewport = viewPort
    End Sub
#End Region 'Constructors

#Region "Methods"
    ''' <summary>
    ''' Setzt die Values
    ''' </summary>
    Public Sub SetValue(ByVal ax As Double, ByVal ay As Double, ByVal ex As Double, ByVal ey As Double, ByVal hight As Double, ByVal supportType As SupportType)
        ' Lagerung löschen !
        Me.Clear()
        Me._SupportType = supportType

        Dim e As VP_Line
        Me._Startpoint.X = ax
        Me._Startpoint.Y = ay
        Me._Endpoint.X = ex
        Me._Endpoint.Y = ey
        ' For example, a start of (0,0) and an end of (0,2) give l = 2 and angle = Atan2(2,0) = 90
        ' degrees.
        Dim l As Double = Geo.Distance(Me.Startpoint, Me.Endpoint)
        Dim angle As Double = System.Math.Atan2(ey - ay, ex - ax) * 180 / System.Math.PI

        Select Case _SupportType
            Case Project.SupportType.Fixed
                e = New VP_Line

                Me.Add(e)
                e.SetValue(0, 0, l, 0)
                e.LineWidth = e.LineWidth * 2

                ' One hatch stroke is drawn per 0.1 of length, rounded up and capped at 1000; for
                ' example, l = 0.55 gives 6 strokes with dx of about 0.092, and l = 0 gives no
                ' strokes.
                Dim nr As Integer = System.Math.Min(1000, SellaVia.Math.MathPlus.RoundUp(Of Integer)(l / 0.1))

                Dim dx As Double = l / nr

                For i As Integer = 0 To nr - 1
                    e = New VP_Line

                    Me.Add(e)
                    ' Each stroke runs from the base line at i*dx up to height hight at (i+1)*dx,
                    ' so the strokes are slanted.
                    e.SetValue(i * dx, 0, (i + 1) * dx, hight)
                Next i

            Case Project.SupportType.ElasticBearing

                e = New VP_Line
                Me.Add(e)
                e.SetValue(0, 0, l, 0)
                e.LineWidth = e.LineWidth * 2

                e = New VP_Line
                Me.Add(e)
                ' A second doubled line runs at a quarter of the height; for example, hight = 0.4
                ' puts it at y = 0.1.
                e.SetValue(0, hight / 4, l, hight / 4)
                e.LineWidth = e.LineWidth * 2

            ' No lines are added, so the collection stays empty and SetBounds yields an empty
            ' rectangle.
            Case Project.SupportType.Hinged
        End Select

        ' The base versions are called because the stored start and end points already hold their
        ' final values and must not be turned or shifted a second time.
        MyBase.Drive(New VP_Point(0, 0), angle)
        MyBase.Move(ax, ay)
    End Sub

    ''' <summary>
    ''' Verschiebt die Lagerung
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double)
        MyBase.Move(dx, dy)

        ' The base class moves the child lines first; the points follow, and the bounds are then
        ' rebuilt from the moved lines.
        Me._Startpoint.X += dx
        Me._Startpoint.Y += dy
        Me._Endpoint.X += dx
        Me._Endpoint.Y += dy
        SetBounds()
    End Sub

    ''' <summary>
    ''' Dreht die Lagerung 
    ''' </summary>
    ''' <param name="DrivePoint">Kippunkt</param>
    ''' <param name="Angle">Drehwinkel in Grad</param>
    Public Overrides Sub Drive(ByVal DrivePoint As VP_Point, ByVal Angle As Double)
        MyBase.Drive(DrivePoint, Angle)

        ' The points are turned about the same point and through the same angle as the lines, so
        ' they stay on the drawn symbol.
        Geo.DrivePoint_DEG(Me._Startpoint, DrivePoint, Angle)
        Geo.DrivePoint_DEG(Me._Endpoint, DrivePoint, Angle)

        SetBounds()
    End Sub

    ''' <summary>
    ''' Spiegelt die Lagerung
    ''' </summary>
    ''' <param name="BasisPoint">Lage des Spiegels</param>
    ''' <param name="Angle">Spiegelwinkel in Grad</param>
    Public Overrides Sub Mirror(ByVal BasisPoint As VP_Point, ByVal Angle As Double)
        MyBase.Mirror(BasisPoint, Angle)

        Geo.Mirror(Me._Startpoint, BasisPoint, Angle)
        Geo.Mirror(Me._Endpoint, BasisPoint, Angle)

        SetBounds()
    End Sub

    ''' <summary>
    ''' Berechnug des umfangreichten Rechtecks
    ''' </summary>
    Protected Overrides Sub SetBounds()
        If Me.Collection.Count = 0 Then
            mBounds = RectangleF.Empty
        Else
            Dim l As VP_Line
            ' The cast expects every child to be a VP_Line, which holds for the children that
            ' SetValue adds; the first line's start seeds the minimum and maximum.
            l = DirectCast(Me.Collection(0), VP_Line)
            Dim min_x As Double = l.StartPoint.X
            Dim min_y As Double = l.StartPoint.Y
            Dim max_x As Double = min_x
            Dim max_y As Double = min_y
            For i As Integer = 0 To Me.Collection.Count - 1 Step 1
                l = DirectCast(Me.Collection(i), VP_Line)
                min_x = System.Math.Min(l.StartPoint.X, min_x)
                min_y = System.Math.Min(l.StartPoint.Y, min_y)
                min_x = System.Math.Min(l.EndPoint.X, min_x)
                min_y = System.Math.Min(l.EndPoint.Y, min_y)
                max_x = System.Math.Max(l.StartPoint.X, max_x)
                max_y = System.Math.Max(l.StartPoint.Y, max_y)
                max_x = System.Math.Max(l.EndPoint.X, max_x)
                max_y = System.Math.Max(l.EndPoint.Y, max_y)
            Next i
            ' For example, the lines (0,0)-(2,0) and (0,0)-(0.1,0.4) give X 0, Y 0, width 2 and
            ' height 0.4, stored as Single.
            mBounds.X = CSng(min_x)
            mBounds.Y = CSng(min_y)
            mBounds.Width = CSng(max_x - min_x)
            mBounds.Height = CSng(max_y - min_y)
        End If
    End Sub

#End Region 'Methods

End Class
