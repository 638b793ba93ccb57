' Paints a two-tone horizontal rule: the Paint handler draws Color1 along pixel row 1 and Color2
' along row 2, from x = 1 to the control's width. The Resize handler keeps the control at a fixed
' height.
Imports System.Drawing

Public Class Line3D

    Private _Color1 As Color = Color.Gray
    Private _Color2 As Color = Color.White

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Color1 As Color
        Get
            Return _Color1
        End Get
        Set(value As Color)
            _Color1 = value
        End Set
    End Property

    Public Property Color2 As Color
        Get
            Return _Color2
        End Get
        Set(value As Color)
            _Color2 = value
        End Set
    End Property
    Private Sub Line3D_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Using p1 As New Pen(Color1, 1)
            e.Graphics.DrawLine(p1, 1, 1, Me.Size.Width, 1)
        End Using
        Using p2 As New Pen(Color2, 1)
            e.Graphics.DrawLine(p2, 1, 2, Me.Size.Width, 2)
        End Using
    End Sub

    Private Sub Line3D_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Height is pinned to 5 whatever the designer or layout asks for. Setting it raises Resize
        ' again, but the value no longer changes, so it stops there.
        Me.Height = 5
    End Sub
End Class
