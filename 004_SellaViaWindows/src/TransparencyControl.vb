' Draws a control whose painted shapes show over its parent while every untouched pixel stays
' see-through. OnPaint renders into an off-screen bitmap filled with TransparenyColor, lets a
' subclass draw through DoPaint, then turns every pixel still exactly that colour transparent
' before copying the bitmap to the screen.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Public Class TransparencyControl
    Inherits Control

    Private _TransparenyColor As Color = Color.Green
    Public Property TransparenyColor As Color
        Get
            Return _TransparenyColor
        End Get
        Set(ByVal value As Color)
            _TransparenyColor = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        SetStyle(ControlStyles.SupportsTransparentBackColor, True)


        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.ContainerControl, True)

        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        SetStyle(ControlStyles.UserPaint, True)

        SetStyle(ControlStyles.FixedHeight, True)
        SetStyle(ControlStyles.FixedWidth, True)
        SetStyle(ControlStyles.Selectable, False)


        BackColor = Color.Transparent
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using b As New Bitmap(Width, Height)
        Using g As Graphics = Graphics.FromImage(b)

        g.SmoothingMode = SmoothingMode.HighQuality
        g.InterpolationMode = InterpolationMode.HighQualityBicubic

        g.Clear(_TransparenyColor)

        DoPaint(g)

        ' Only exact colour matches are cleared, so anti-aliased edges blended with the key colour
        ' keep a tint of it.
        b.MakeTransparent(_TransparenyColor)

        e.Graphics.DrawImage(b, 0, 0)

        End Using
        End Using
    End Sub

    ''' <summary>
    ''' Empty here; subclasses override it to draw onto the bitmap's Graphics.
    ''' </summary>
    Protected Overridable Sub DoPaint(ByVal g As Graphics)

    End Sub

End Class
