Imports System.ComponentModel

Namespace Common

    ''' <summary>A model whose changes the views follow.</summary>
    Public Interface IModel
        Inherits INotifyPropertyChanged
    End Interface

    ''' <summary>A view attached to a controller; it is told of model changes.</summary>
    Public Interface IView
        Sub ModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
    End Interface

    Public Interface IController
        Inherits IService
        Property Enabled As Boolean
        Property Model As IModel
        Sub Attach(view As IView)
        Sub Detach(view As IView)
        Sub Clear()
    End Interface

    ''' <summary>The place of work the program is in (input, calculated, ...).</summary>
    Public Interface IWorkPlace
        Property WorkPlace As String
        Event WorkPlaceChanged(sender As Object, e As EventArgs)
    End Interface

    ''' <summary>The controller between the current model and its views.</summary>
    Public Interface IViewController
        Inherits IController, IModel, IWorkPlace
        Sub Refresh()
    End Interface

End Namespace

Namespace Common

    ''' <summary>A component of a position (geometry, bearing, loads) that is looked up by its type.</summary>
    Public Interface IComponentDesc
    End Interface

End Namespace
