' Draws a support symbol in yellow with a red outline. It is either a pillar, made of a circle
' above a triangle, or a four-point box. Init resolves the geometry components and builds the
' pillar. ModifyGraphic rebuilds whichever form is present, keeping the box at its current width
' and height. toPillar and toBox both Clear first, so only one form is ever held at a time.
Imports SellaVia.ViewGraphic
Imports HIT.Project

Public Class CutSupport
    Inherits vp_PartPicture
    Implements IHITGraphic

#Region "Member"

    Dim pos As HitPosition = Nothing
    Private geoData As IGeoData
    Private hHit As hHitGeometry

    Private circle As vp_Circle
    Private triangel As vp_Polygon
    Private box As vp_Polygon
    ''' <summary>
    ''' Circle radius; the triangle's apex also sits at y = -r, touching the bottom of the circle.
    ''' </summary>
    Private Const r = 0.037500000000000006

    Private Const th = 0.11249999999999999
    Private Const tc = 0.15000000000000002

#End Region

#Region "Konstruktor"

    Public Sub New(_Viewport As vp_Viewport)

        MyBase.New(_Viewport)

    End Sub

#End Region

    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init
        Clear()
        pos = position
        geoData = pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        hHit = pos.Geometry.GetComponent(Of hHitGeometry)()
        CreateNewGraphic()
    End Sub

    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    ''' <summary>
    ''' Every changed property, whatever its name, leads to a relayout and SetBounds.
    ''' </summary>
    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        ModifyGraphic()
        SetBounds()
    End Sub

    Private Sub CreateNewGraphic()
        toPillar()
        ModifyGraphic()

    End Sub

    Private Sub ModifyGraphic()

        If Me.Visible Then
            If IsPillar Then
                toPillar()
            ElseIf box IsNot Nothing AndAlso box.Collection.Count = 4 Then
                ' Width and height are read back from the corner differences that toBox wrote, so
                ' the rebuilt box keeps its size but starts again at the origin. The count check
                ' ensures that indexes 0 to 2 exist.
                toBox(box.Point(1).X - box.Point(0).X, box.Point(2).Y - box.Point(1).Y)
            End If
        End If

    End Sub

    Sub toPillar()
        Clear()
        circle = New vp_Circle(Viewport)
        Add(circle)
        circle.FillColor = Color.Yellow
        circle.LineColor = Color.Red

        triangel = New vp_Polygon(Viewport)
        triangel.CreatePoints(3)
        Add(triangel)
        triangel.FillColor = Color.Yellow
        triangel.LineColor = Color.Red

        ' Worked corners: apex (0,-0.0375), then (-0.075,-0.15), then (0.075,-0.15). This gives a
        ' triangle of width 0.15, centred under the circle.
        circle.SetValue(0, 0, r)
        triangel.SetPoint(0, 0, -r)
        triangel.SetPointDelta(1, -2 * r, -th)
        triangel.SetPointDelta(2, tc, 0)


    End Sub


    Sub toBox(width As Double, height As Double)
        Clear()
        box = New vp_Polygon()
        box.CreatePoints(4)
        Add(box)
        box.FillColor = Color.Yellow
        box.LineColor = Color.Red

        ' Example with width 0.3 and height 0.2: corners (0,0), (0.3,0), (0.3,0.2), (0,0.2).
        box.SetPoint(0, 0, 0)
        box.SetPointDelta(1, width, 0)
        box.SetPointDelta(2, 0, height)
        box.SetPointDelta(3, -width, 0)

    End Sub

    ReadOnly Property Radius As Double
        Get
            Return r
        End Get
    End Property

    ReadOnly Property IsPillar As Boolean
        Get
            ' This is true only while the current circle and triangle are both in the collection;
            ' after toBox clears them it is false.
            Return Me.Collection.Contains(circle) AndAlso Me.Collection.Contains(triangel)

        End Get
    End Property

    Public Overrides Sub MoveTo(dx As Double, dy As Double)
        If Visible Then
            ' The relayout resets the shapes to origin-based coordinates before the shift is
            ' applied.
            ModifyGraphic()
            Move(dx, dy)
        End If
    End Sub

End Class
