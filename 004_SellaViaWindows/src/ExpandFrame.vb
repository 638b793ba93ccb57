' A panel with a header strip that collapses to the header's height and expands back to a
' remembered height, driven by its ExpandButton. The button's ExpandChanged resizes the frame,
' records the state and re-raises the event from the frame. Setting Expand goes through the
' button, so the same path runs.
Imports System.Windows.Forms

Public Class ExpandFrame
    Inherits System.Windows.Forms.Panel

    ''' <summary>
    ''' The height restored on expanding; each collapse replaces it with the current height, so 200
    ''' applies only until the first collapse or until Max is set.
    ''' </summary>
    Private _max As Integer = 200
    Private _expand As Boolean = True

    Public Event ExpandChanged(ByVal sender As Object, ByVal e As ExpandChangedEventArgs)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        MyInitializeComponent()

    End Sub

    Public Property Expand() As Boolean
        Get
            Return _expand
        End Get
        Set(ByVal Value As Boolean)
            _expand = Value
            ExpandButton1.Expand = Value
        End Set
    End Property

    Public Property Max() As Integer
        Get
            Return _max
        End Get
        Set(ByVal Value As Integer)
            _max = Value
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal Value As String)
            Label1.Text = Value
        End Set
    End Property

    Public Property HeaderColor() As System.Drawing.Color
        Get
            Return HeaderPanel.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            HeaderPanel.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Collapsing a 300-pixel frame with a 24-pixel header stores 300 in _max and sets the height
    ''' to 24; expanding then sets 300 again.
    ''' </summary>
    Private Sub ExpandButton1_ExpandChanged(ByVal sender As Object, ByVal e As ExpandChangedEventArgs) Handles ExpandButton1.ExpandChanged
        If e.Expand Then
            Me.Height = _max
        Else
            _max = Me.Height
            Me.Height = HeaderPanel.Height
        End If
        _expand = e.Expand
        OnExpandChanged()
    End Sub

    Protected Sub OnExpandChanged()
        RaiseEvent ExpandChanged(Me, New ExpandChangedEventArgs(_expand))
    End Sub

End Class
