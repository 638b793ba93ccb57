' Draws an orange rectangle labelled "HT" and keeps an insertion point in step with every move,
' rotation and mirror applied to the picture. SetValue rebuilds the content in local coordinates:
' a rectangle centred on x = 0, running from y = 0 to the given length. It then moves everything
' to the requested point. Each transform override updates _InsertPoint the same way as the drawn
' shapes. Each one then recomputes the bounds as the union of the child bounds.
Imports SellaVia.ViewGraphic
Imports HIT.Project

<Serializable()> _
Public Class HTElementPlan
    Inherits vp_PartPicture

    Private _InsertPoint As New vp_Point

    Private _tensionBarsPlan As TensionBarPlanBase

    ''' <summary>
    ''' The viewport is assigned through the property here, not passed to the base constructor.
    ''' </summary>
    Sub New(ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
    End Sub

    Public Sub SetValue(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal len As Double)
        Clear()

        _InsertPoint.X = x
        _InsertPoint.Y = y

        Dim r As New vp_Rectangle
        Add(r)
        ' Example: width 0.4 and len 1.0 give a rectangle from x -0.2 to 0.2 and y 0 to 1. The
        ' text is then placed at the rectangle's first point plus half the width and half the
        ' length.
        r.SetValue(-width / 2, 0, width / 2, len)
        r.FillColor = Color.Orange

        Dim t As New vp_Text
        Add(t)
        t.HorizontalAlignment = StringAlignment.Center
        t.VerticalAlignment = StringAlignment.Center
        t.SetValue(r.Point(0).X + (width / 2), r.Point(0).Y + (len / 2), "HT")

        ' MyBase.Move is called here, not the override, because _InsertPoint was already set to
        ' (x, y). The override would shift the insertion point a second time.
        MyBase.Move(x, y)
    End Sub

    Public ReadOnly Property InsertPoint() As vp_Point
        Get
            Return _InsertPoint
        End Get
    End Property

    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double)
        MyBase.Move(dx, dy)
        _InsertPoint.X += dx
        _InsertPoint.Y += dy
        SetBounds()
    End Sub

    Public Overrides Sub Drive(ByVal DrivePoint As vp_Point, ByVal Angle As Double)
        MyBase.Drive(DrivePoint, Angle)
        Geo.DrivePoint_DEG(_InsertPoint, DrivePoint, Angle)
        SetBounds()
    End Sub

    Public Overrides Sub Mirror(ByVal BasisPoint As vp_Point, ByVal Angle As Double)
        MyBase.Mirror(BasisPoint, Angle)
        Geo.Mirror(_InsertPoint, BasisPoint, Angle)
        SetBounds()
    End Sub

    ''' <summary>
    ''' Empty content gives a zero rectangle. Otherwise the bounds are the union of all child
    ''' bounds. Example: children at (0,0,1,1) and (2,-1,1,1) give X 0, Y -1, Width 3, Height 2.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        If Collection.Count = 0 Then
            mBounds.X = 0
            mBounds.Y = 0
            mBounds.Width = 0
            mBounds.Height = 0
        Else
            mBounds.X = Collection.Item(0).Bounds.X
            mBounds.Y = Collection.Item(0).Bounds.Y

            Dim xEnd As Double = mBounds.X
            Dim yEnd As Double = mBounds.Y

            For i As Integer = 0 To Collection.Count - 1
                Dim s As vp_ViewBase = Collection.Item(i)
                mBounds.X = Math.Min(s.Bounds.X, mBounds.X)
                mBounds.Y = Math.Min(s.Bounds.Y, mBounds.Y)

                xEnd = Math.Max(s.Bounds.X + s.Bounds.Width, xEnd)
                yEnd = Math.Max(s.Bounds.Y + s.Bounds.Height, yEnd)
            Next
            mBounds.Width = xEnd - mBounds.X
            mBounds.Height = yEnd - mBounds.Y
        End If
    End Sub

End Class
