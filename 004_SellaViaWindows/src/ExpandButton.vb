' A custom-drawn toggle control that shows one of two images and reports each change of its
' expanded state through ExpandChanged. Mouse-down marks the button pushed and repaints. Mouse-up
' clears that, flips the state and raises the event. OnPaint draws into a reused offscreen bitmap,
' picks the image from the current state, centres it and treats its top-left pixel colour as
' transparent.
Imports System.Drawing

Public Class ExpandButton
    Inherits System.Windows.Forms.Control

    Private _CollapsImage As System.Drawing.Image
    Private _ExpandImage As System.Drawing.Image
    Private _Transparent As Boolean = True
    Private _bPushed As Boolean = False
    Private _bmpOffscreen As Bitmap

    ''' <summary>
    ''' While True, OnPaint shows CollapsImage, and while False it shows ExpandImage.
    ''' </summary>
    Private _expand As Boolean = True

    Public Event ExpandChanged(ByVal sender As Object, ByVal e As ExpandChangedEventArgs)

    Public Property CollapsImage() As System.Drawing.Image
        Get
            Return _CollapsImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            _CollapsImage = value
        End Set
    End Property

    Public Property ExpandImage() As System.Drawing.Image
        Get
            Return _ExpandImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            _ExpandImage = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this repaints and raises ExpandChanged even when the value is unchanged, so
    ''' listeners such as ExpandFrame react to every assignment.
    ''' </summary>
    Public Property Expand() As Boolean
        Get
            Return _expand
        End Get
        Set(ByVal Value As Boolean)
            _expand = Value
            Invalidate()
            OnExpandChanged()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics
        Dim PushOffset As Integer = 0
        Dim rect As Rectangle
        Dim img As Image
        ' Created again whenever the client size changes (at least 1 x 1); each frame is drawn here,
        ' then copied to the screen once.
        If _bmpOffscreen Is Nothing OrElse _bmpOffscreen.Size <> Me.ClientSize Then
            If _bmpOffscreen IsNot Nothing Then _bmpOffscreen.Dispose()
            _bmpOffscreen = New Bitmap(Math.Max(1, Me.ClientSize.Width), Math.Max(1, Me.ClientSize.Height))
        End If

        g = Graphics.FromImage(_bmpOffscreen)
        g.Clear(Me.BackColor)

        If _expand Then
            img = _CollapsImage
        Else
            img = _ExpandImage
        End If

        ' The image sits one pixel right and down of centre while not pushed, and exactly centred
        ' while pushed.
        If _bPushed = False Then
            PushOffset = 1
        End If

        If img IsNot Nothing Then
            ' The division gives a Double that is rounded on assignment: a 20-pixel control with a
            ' 15-pixel image gives 2.5, which rounds to even, so x is 2 before the offset is
            ' added.
            Dim x As Integer = (Me.Width - img.Width) / 2 + PushOffset
            Dim y As Integer = (Me.Height - img.Height) / 2 + PushOffset
            rect = New Rectangle(x, y, img.Width, img.Height)
            'Draw the button.
            Dim ia As New System.Drawing.Imaging.ImageAttributes
            ' Equal low and high bounds make exactly the top-left pixel's colour transparent, and
            ' each call copies the image into a new bitmap.
            ia.SetColorKey(BackgroundImageColor(img), BackgroundImageColor(img))
            g.DrawImage(img, rect, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
            ia.Dispose()
        End If
        g.Dispose()
        ' The finished frame reaches the screen in one draw, and because OnPaintBackground is
        ' empty nothing is erased first.
        e.Graphics.DrawImage(_bmpOffscreen, 0, 0)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Left empty so the default background fill is skipped; OnPaint still covers the whole client
    ''' area by clearing the offscreen bitmap with BackColor.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        _bPushed = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The state is flipped directly rather than through Expand, so the repaint and the event
        ' each happen once, and the event carries the new value.
        _bPushed = False
        _expand = Not _expand
        Invalidate()
        OnExpandChanged()
    End Sub

    ''' <summary>
    ''' Reads the pixel at (0, 0) through a temporary Bitmap copy, which is disposed on return.
    ''' </summary>
    Private Function BackgroundImageColor(ByVal image As Image) As Color
        Using bmp As New Bitmap(image)
            Return bmp.GetPixel(0, 0)
        End Using
    End Function

    Protected Sub OnExpandChanged()
        RaiseEvent ExpandChanged(Me, New ExpandChangedEventArgs(_expand))
    End Sub

End Class
