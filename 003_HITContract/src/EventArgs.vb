''' <summary>A message the validating controller hands to its managers.</summary>
Public Class ManagerValidatingEventArgs
    Inherits EventArgs

    Public Sub New(validatingMessage As IValidatingMessage)
        Me.ValidatingMessage = validatingMessage
    End Sub

    Public ReadOnly Property ValidatingMessage As IValidatingMessage

End Class

''' <summary>A change of the message list: the message (Nothing for a whole run) and what happened.</summary>
Public Class MessageListEventArgs
    Inherits EventArgs

    Public Sub New(message As IValidatingMessage, action As String)
        Me.Message = message
        Me.Action = action
    End Sub

    Public ReadOnly Property Message As IValidatingMessage
    Public ReadOnly Property Action As String

End Class

''' <summary>A progress text of a long-running service.</summary>
Public Class NotifyInformationEventArgs
    Inherits EventArgs

    Public Sub New(info As String)
        Me.Info = info
    End Sub

    Public ReadOnly Property Info As String

End Class

''' <summary>The element that changed: its index in its laying section, and the section's index.</summary>
Public Class ElementChangedEventArg
    Inherits EventArgs

    Public Sub New(elementIndex As Integer, layingSectionIndex As Integer)
        Me.ElementIndex = elementIndex
        Me.LayingSectionIndex = layingSectionIndex
    End Sub

    Public ReadOnly Property ElementIndex As Integer
    Public ReadOnly Property LayingSectionIndex As Integer

End Class

''' <summary>Progress of a calculation in percent.</summary>
Public Class ProgressChangedEventArgs
    Inherits EventArgs

    Public Sub New(procent As Double)
        Me.Procent = procent
    End Sub

    Public ReadOnly Property Procent As Double

End Class

''' <summary>A message sent through IMessageSender.</summary>
Public Interface IMessage
End Interface

Public Class MessageEventArgs
    Inherits EventArgs

    Public Sub New(message As IMessage)
        Me.Message = message
    End Sub

    Public ReadOnly Property Message As IMessage

End Class
