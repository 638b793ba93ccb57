' Relays messages as an event: SendMessage wraps the message in MessageEventArgs and raises Sent
' with the caller's sender, so subscribers see the original source. The factory builds a new
' sender per call, so only handlers on that instance receive its messages.
Imports SellaVia.Common
Imports HIT.Contract

Public Class MessageSender
    Implements IMessageSender

    Public Event Sent(obj As Object, e As MessageEventArgs) Implements IMessageSender.Sent

    Public ReadOnly Property Name As String Implements IService.Name
        Get
            Return Me.GetType().Name
        End Get
    End Property

    Public Sub SendMessage(sender As Object, m As IMessage) Implements IMessageSender.SendMessage
        OnSent(sender, m)
    End Sub

    ''' <summary>
    ''' Protected so subclasses can raise Sent as well; with no subscribers, RaiseEvent does
    ''' nothing.
    ''' </summary>
    Protected Sub OnSent(sender As Object, m As IMessage)
        RaiseEvent Sent(sender, New MessageEventArgs(m))
    End Sub
End Class

Public Class MessageSenderFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New MessageSender()
    End Function
End Class
