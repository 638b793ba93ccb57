' A container that folds to Min height and unfolds to Max height when its fold button is clicked
' or Expanded is set. On each change it can shift sibling controls lying below it, then resizes,
' hides children that fall outside the new height and restores those it hid, and finally raises
' ExpandedChanged. A resize handler keeps the button in the top-right corner with a style matching
' the state. The paint handler draws a gray guide line ending in a small circle below the button.
Imports System.Drawing

''' <summary>
''' ParentControlDesigner lets the panel hold child controls in the Windows Forms designer.
''' </summary>
<System.ComponentModel.Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design", GetType(System.ComponentModel.Design.IDesigner))> _
Public Class ExpandablePanel
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Both bounds start as the control's height at construction, so until Min or Max is set,
    ''' folding leaves the height unchanged.
    ''' </summary>
    Private _Min As Integer = Me.Height
    Private _Max As Integer = Me.Height
    Private _Expanded As Boolean = True
    Private _Expandable As Boolean = True
    Private _AutoControlArrange As Boolean = False
    Private _ButtonOffset As Integer = 3
    ''' <summary>
    ''' Only children hidden by folding are kept here, so unfolding shows those and not ones hidden
    ''' by other code.
    ''' </summary>
    Private _FoldHidden As New System.Collections.Generic.List(Of System.Windows.Forms.Control)

    Public Event ExpandedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Property Max() As Integer
        Get
            Return _Max
        End Get
        Set(ByVal Value As Integer)
            _Max = Value
        End Set
    End Property
    Public Property Min() As Integer
        Get
            Return _Min
        End Get
        Set(ByVal Value As Integer)
            _Min = Value
        End Set
    End Property
    Public Property Expanded() As Boolean
        Get
            Return _Expanded
        End Get
        Set(ByVal Value As Boolean)
            ' Nothing runs when the value is unchanged. RefreshDownControls runs before the height
            ' changes because it finds siblings by the panel's old bottom edge.
            If _Expanded <> Value Then
                _Expanded = Value
                Me.RefreshDownControls()
                If _Expanded Then
                    Me.Height = _Max
                Else
                    Me.Height = _Min
                End If
                Dim ctrl As System.Windows.Forms.Control
                For Each ctrl In Me.Controls
                    ' Children whose top lies at or below the new height are hidden, and those
                    ' hidden here reappear on expanding. The fold button is left alone.
                    If Not ctrl Is DropDownButton1 Then
                        If ctrl.Top >= Me.Height Then
                            ' While the panel itself is hidden, each child's Visible reads False,
                            ' so the child is recorded anyway and can be shown again later.
                            If (ctrl.Visible OrElse Not Me.Visible) AndAlso Not _FoldHidden.Contains(ctrl) Then _FoldHidden.Add(ctrl)
                            ctrl.Visible = False
                        ElseIf _FoldHidden.Remove(ctrl) Then
                            ctrl.Visible = True
                        End If
                    End If
                Next
                Me.Invalidate()
                Me.OnExpandedChanged()
            End If
        End Set
    End Property
    Public Property Expandable() As Boolean
        Get
            Return _Expandable
        End Get
        Set(ByVal Value As Boolean)
            ' Hides or shows the fold button and repaints so the guide line is drawn or dropped;
            ' Expanded is left as it is.
            _Expandable = Value
            Me.DropDownButton1.Visible = _Expandable
            Me.Invalidate()
        End Set
    End Property


    Public Property AutoControlArrange() As Boolean
        Get
            Return _AutoControlArrange
        End Get
        Set(ByVal Value As Boolean)
            _AutoControlArrange = Value
        End Set
    End Property

    Public Property ButtonOffset() As Integer
        Get
            Return _ButtonOffset
        End Get
        Set(ByVal Value As Integer)
            If _ButtonOffset <> Value Then
                _ButtonOffset = Value
                ' Raising Resize re-runs ExpandablePanel_Resize, which moves the button to the new
                ' offset.
                OnResize(EventArgs.Empty)
            End If
        End Set
    End Property


    Protected Sub OnExpandedChanged()
        RaiseEvent ExpandedChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Runs only with AutoControlArrange set and a parent present, and _Expanded already holds the
    ''' new state. It moves siblings whose left edge lies within the panel's horizontal span
    ''' (inclusive) and whose top is at or below the panel's bottom. With Max 200, Min 40 and Top
    ''' 10, collapsing moves siblings with Top &gt;= 210 up by 160, and expanding from 40 moves
    ''' those with Top &gt;= 50 down by 160.
    ''' </summary>
    Private Sub RefreshDownControls()
        If _AutoControlArrange = False Or Me.Parent Is Nothing Then Exit Sub
        Dim PartH As Integer = _Max - _Min
        Dim ctrl As System.Windows.Forms.Control
        For Each ctrl In Me.Parent.Controls
            If ctrl.Left >= Me.Left And ctrl.Left <= Me.Left + Me.Width Then
                If ctrl.Top >= Me.Top + Me.Height Then
                    If _Expanded Then
                        ctrl.Top += PartH
                    Else
                        ctrl.Top -= PartH
                    End If
                End If
            End If
        Next

    End Sub

    Private Sub DropDownButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownButton1.Click
        Me.Expanded = Not _Expanded
    End Sub

    Private Sub ExpandablePanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If _Expanded Then
            ' Width 200, offset 3 and a 16-pixel button place the button at (181, 3); only Style
            ' differs between the two branches.
            DropDownButton1.Location = New Point(Me.Width - _ButtonOffset - DropDownButton1.Width, _ButtonOffset)
            DropDownButton1.Style = DropDownButton.ButtonStyle.Drop
        Else
            DropDownButton1.Location = New Point(Me.Width - _ButtonOffset - DropDownButton1.Width, _ButtonOffset)
            DropDownButton1.Style = DropDownButton.ButtonStyle.[Down]
        End If
    End Sub


    Private Sub ExpandablePanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If _Expandable Then
            ' With the button at (181, 3), 16 by 16, offset 3 and panel height 200, x is 188, the
            ' line runs from y 22 to 191, and the 6-pixel circle spans y 191 to 197.
            Dim pt1x As Single = DropDownButton1.Location.X + DropDownButton1.Width / 2 - 1
            Dim pt1y As Single
            Dim pt2y As Single
            Dim DiameterEllipse As Single = 6
            pt1y = DropDownButton1.Location.Y + DropDownButton1.Height + _ButtonOffset
            pt2y = Me.Size.Height - _ButtonOffset - DiameterEllipse
            ' A panel too short for the line, such as one folded close to the button's height,
            ' gets neither line nor circle.
            If pt2y > pt1y Then
                e.Graphics.DrawLine(Pens.Gray, pt1x, pt1y, pt1x, pt2y)
                e.Graphics.DrawEllipse(Pens.Gray, pt1x - DiameterEllipse / 2, pt2y, DiameterEllipse, DiameterEllipse)
            End If
        End If
    End Sub
End Class
