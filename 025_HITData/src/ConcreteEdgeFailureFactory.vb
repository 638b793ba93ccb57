' Creates ConcreteEdgeFailure instances behind IConcreteEdgeFailureFactory, each one starting with
' the given beta already set.
Imports HIT.Contract
Friend NotInheritable Class ConcreteEdgeFailureFactory

    Implements IConcreteEdgeFailureFactory

    Public Function Create(beta As Double) As IConcreteEdgeFailure Implements IConcreteEdgeFailureFactory.Create

        Return New ConcreteEdgeFailure() With {.Beta = beta}

    End Function

End Class
