Namespace Common

    ''' <summary>A plug-in the host loads from the PlugIns section and starts from its menu.</summary>
    Public Interface IPlugIn
        Sub Activate(services As IApplicationServices)
        Sub DeActivate()
    End Interface

    ''' <summary>The name the host shows for a plug-in class.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInNameAttribute
        Inherits Attribute

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
    End Class

End Namespace
