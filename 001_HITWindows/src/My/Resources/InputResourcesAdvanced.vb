Namespace My.Resources

    ''' <summary>
    ''' Looks up an input text by a name built at run time (an enum's description, "&lt;case&gt;ToolTip"):
    ''' the InputResources string of that name, or the name itself where none is given.
    ''' </summary>
    Friend Class InputResourcesAdvanced
        Friend Shared Function GetString(name As String) As String
            Dim text As String = InputResources.ResourceManager.GetString(name, InputResources.Culture)
            Return If(text, name)
        End Function
    End Class

End Namespace
