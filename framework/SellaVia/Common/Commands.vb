' Declares two command shapes: ICommand, which can check whether a command may run and then run it
' with an untyped parameter, and AbstractCommand, whose subclasses supply both steps for a typed
' parameter.
Namespace Common

    Public Interface ICommand
        Event CanExecuteChanged As EventHandler
        Function CanExecute(parameter As Object) As Boolean
        Sub Execute(parameter As Object)
    End Interface

    ''' <summary>A command over a typed parameter.</summary>
    Public MustInherit Class AbstractCommand(Of T)
        Public Event CanExecuteChanged As EventHandler
        Public MustOverride Function CanExecute(parameter As T) As Boolean
        Public MustOverride Sub Execute(parameter As T)
    End Class

End Namespace
