''' <summary>
''' PLugin class to provide factory for selection strategy of hit case 6.
''' </summary>
''' <remarks></remarks>
Public Class Case6HIT2Selection
    Inherits Case2HIT2Selection

    Private ReadOnly m_serviceContainer As IServiceProvider

    ''' <summary>
    ''' Constructor with a IServiceContainer.
    ''' </summary>
    ''' <param name="serviceContainer">is the service container, which is the connection between this factory and the actual model</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Method to overwrite the base method.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPreCamber() As Double
        ' Case 6 applies no pre-camber, so this returns zero whatever the geometry. Every
        ' other step of the selection is inherited unchanged from Case2HIT2Selection.
        Return 0.0
    End Function

End Class
