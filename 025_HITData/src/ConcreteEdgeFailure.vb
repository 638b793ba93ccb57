' Serializable holder of a single settable Beta value behind IConcreteEdgeFailure.
Imports System.Runtime.Serialization.Formatters.Binary
Imports HIT.Contract

<Serializable()>
Public Class ConcreteEdgeFailure
    Implements IConcreteEdgeFailure

    Public Property Beta As Double Implements IConcreteEdgeFailure.Beta

End Class
