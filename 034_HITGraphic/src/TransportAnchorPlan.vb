' Draws one transport anchor as an orange rectangle labelled "TA" and keeps an insert point in
' step with every move, rotation and mirror of the drawing. SetValue builds the shapes around the
' local origin and then shifts them to the insert point. The Move, Drive and Mirror overrides
' apply the same transform to the insert point and then recompute the bounding box from the
' children.
Imports SellaVia.unvell.ReoGrid.DataFormat
Imports SellaVia.ViewGraphic

<Serializable>
Public Class TransportAnchorPlan
    Inherits SellaVia.ViewGraphic.vp_PartPicture
    ''' <summary>
    ''' Reference position of the anchor; the situation plan passes it as the pivot when it rotates
    ''' the anchor.
    ''' </summary>
    Private _InsertPoint As New SellaVia.ViewGraphic.vp_Point()

    Public Sub New(ByVal viewPort As SellaVia.ViewGraphic.vp_Viewport)
        MyBase.New()
        Me.Viewport = viewPort
    End Sub

    ''' <summary>
    ''' Clear comes first so that a repeated call replaces the shapes instead of stacking them. The
    ''' rectangle spans x from -width/2 to width/2 and y from 0 to len, so the origin sits in the
    ''' middle of one short edge; for example, width 0.2 and len 0.12 give -0.1..0.1 by 0..0.12.
    ''' </summary>
    Public Sub SetValue(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal len As Double)
        Clear()
        _InsertPoint.X = x
        _InsertPoint.Y = y

        Dim rect As New vp_Rectangle
        MyBase.Add(rect)
        rect.SetValue(-width / 2, 0, width / 2, len)
        rect.FillColor = Color.Orange

        Dim txt As New vp_Text
        MyBase.Add(txt)
        txt.HorizontalAlignment = StringAlignment.Center
        txt.VerticalAlignment = StringAlignment.Center
        ' If Point(0) is the corner (-width/2, 0), the label lands at (0, len/2), the centre of
        ' the rectangle.
        txt.SetValue(rect.Point(0).X + width / 2, rect.Point(0).Y + len / 2, "TA")
        ' This calls MyBase.Move and not Me.Move, because the override would add x and y to the
        ' insert point a second time: x=1, y=2 would leave it at (2, 4) instead of (1, 2).
        MyBase.Move(x, y)
    End Sub

    Public ReadOnly Property InsertPoint As vp_Point
        Get
            Return _InsertPoint
        End Get
    End Property

    Public Overrides Sub Move(dx As Double, dy As Double)
        MyBase.Move(dx, dy)
        _InsertPoint.X += dx
        _InsertPoint.Y += dy
        SetBounds()
    End Sub

    ''' <summary>
    ''' The insert point is rotated about the same pivot and by the same angle, so it stays on the
    ''' anchor.
    ''' </summary>
    Public Overrides Sub Drive(DrivePoint As vp_Point, Angle As Double)
        MyBase.Drive(DrivePoint, Angle)
        Geo.DrivePoint_DEG(_InsertPoint, DrivePoint, Angle)
        SetBounds()
    End Sub

    Public Overrides Sub Mirror(BasisPoint As vp_Point, angle As Double)
        MyBase.Mirror(BasisPoint, angle)
        Geo.Mirror(_InsertPoint, BasisPoint, angle)
        SetBounds()
    End Sub

    ''' <summary>
    ''' Union of the child bounds. For example, children (0,0,2,1) and (-1,3,1,1) give X=-1, Y=0,
    ''' Width=3, Height=4. An empty collection gives an all-zero box.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        If Collection.Count = 0 Then
            mBounds.X = 0
            mBounds.Y = 0
            mBounds.Width = 0
            mBounds.Height = 0
            Exit Sub
        End If

        mBounds.X = Collection(0).Bounds.X
        mBounds.Y = Collection(0).Bounds.Y
        Dim max_X As Double = mBounds.X
        Dim max_Y As Double = mBounds.Y
        For i As Integer = 0 To Collection.Count - 1
            With Collection.Item(i)
                mBounds.X = Math.Min(.Bounds.X, mBounds.X)
                mBounds.Y = Math.Min(.Bounds.Y, mBounds.Y)
                max_X = Math.Max(.Bounds.X + .Bounds.Width, max_X)
                max_Y = Math.Max(.Bounds.Y + .Bounds.Height, max_Y)
            End With
        Next
        mBounds.Width = max_X - mBounds.X
        mBounds.Height = max_Y - mBounds.Y

    End Sub
End Class
