' Trace switch offered as a service: a System.Diagnostics TraceSwitch whose level is read from the
' application's switch configuration under its display name. The factory uses the parameterless
' constructor, so its instances always use the display name "MainSwitch".
Imports SellaVia.Common

Public Class HITTraceSwitch
    Inherits TraceSwitch
    Implements ITraceSwitch

    ''' <summary>
    ''' Returns the type name, not the display name given to the base constructor.
    ''' </summary>
    Public ReadOnly Property Name As String Implements ITraceSwitch.Name
        Get
            Return Me.GetType().Name
        End Get
    End Property

    Public Sub New()
        MyBase.New("MainSwitch", "Wichtige Meldungen")
    End Sub

    Public Sub New(displayName As String, discription As String)
        MyBase.New(displayName, discription)
    End Sub
    ''' <summary>
    ''' defaultSwitchValue applies when the configuration sets no level for this switch.
    ''' </summary>
    Public Sub New(displayName As String, discription As String, defaultSwitchValue As String)
        MyBase.New(displayName, discription, defaultSwitchValue)
    End Sub

End Class

Public Class HITTraceSwitchFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New HITTraceSwitch
    End Function
End Class
