Imports System.Drawing
Imports System.Windows.Forms

Namespace ViewGraphic

    ''' <summary>An object that reacts when the mouse is over it in a viewport.</summary>
    Public Interface IMouseOver
        Property ID As String
        Property Tag As Object
        Property allowMouseOver As Boolean
        Property allowHightlighting As Boolean
        ''' <summary>True when the mouse position of e (screen coordinates) lies on the object.</summary>
        Function MouseOver(e As MouseEventArgs) As Boolean
        Sub SetHightLighting(g As Graphics, hightLighting As Boolean)
    End Interface

    ''' <summary>A mouse-over object that can also be clicked.</summary>
    Public Interface IMouseClick
        Inherits IMouseOver
        Property allowMouseClick As Boolean
    End Interface

    ''' <summary>A mouse-over object whose value the user can edit through an IEditController.</summary>
    Public Interface IEditable
        Inherits IMouseOver
        Property allowEdit As Boolean
    End Interface

    Public Interface IMouseOverObserver
        Sub MouseOverChanged(sender As Object, e As MouseOverEventArgs)
    End Interface

    Public Interface IMouseClickObserver
        Sub MouseClick(sender As Object, e As MouseClickEventArgs)
    End Interface

    ''' <summary>Keeps the mouse-over objects and tells its observers which one is under the mouse.</summary>
    Public Interface IMouseOverHandler
        Sub Add(item As IMouseOver)
        Sub Remove(item As IMouseOver)
        Sub Attach(observer As IMouseOverObserver)
        Sub Detach(observer As IMouseOverObserver)
    End Interface

    ''' <summary>Keeps the clickable objects and tells its observers which one was clicked.</summary>
    Public Interface IMouseClickHandler
        Sub Add(item As IMouseClick)
        Sub Remove(item As IMouseClick)
        Sub Attach(observer As IMouseClickObserver)
        Sub Detach(observer As IMouseClickObserver)
    End Interface

    Public Class MouseOverEventArgs
        Inherits EventArgs
        Public Sub New(mouseOverObject As IMouseOver)
            Me.MouseOverObject = mouseOverObject
        End Sub
        ''' <summary>The object under the mouse, or Nothing when the mouse left all objects.</summary>
        Public ReadOnly Property MouseOverObject As IMouseOver
    End Class

    Public Class MouseClickEventArgs
        Inherits EventArgs
        Public Sub New(mouseOverObject As IMouseClick)
            Me.MouseOverObject = mouseOverObject
        End Sub
        Public ReadOnly Property MouseOverObject As IMouseClick
    End Class

    ''' <summary>Edits the value behind an IEditable: Init with its ID and Tag, then show caption, value and unit, and write back with SetValue.</summary>
    Public Interface IEditController
        ReadOnly Property HasError As Boolean
        ReadOnly Property Message As String
        Function GetCaption() As String
        Function GetValue() As String
        Function SetValue(value As String) As Boolean
        Function GetUnitSymbol() As String
        Sub Init(ID As String, Tag As Object)
    End Interface

    ''' <summary>A node of a drawing tree; List holds its children, or Nothing for a leaf.</summary>
    Public Interface IComposite(Of T)
        ReadOnly Property List As List(Of T)
    End Interface

    Public Enum VerticalAlignment
        Top
        Center
        Bottom
    End Enum

End Namespace
