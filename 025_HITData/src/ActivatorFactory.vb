''' <summary>
''' Implements ISimpleFactory by building a new T through its parameterless constructor, returned
''' typed as TFactoryReturn.
''' </summary>
Friend NotInheritable Class ActivatorFactory(Of TFactoryReturn, T As {TFactoryReturn, New})

    Implements ISimpleFactory(Of TFactoryReturn)

    Public Function Create() As TFactoryReturn Implements ISimpleFactory(Of TFactoryReturn).Create

        Return New T()

    End Function

End Class
