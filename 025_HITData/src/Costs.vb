' Serializable holder of a price and a PercentExpensive value, both Double and freely settable,
' behind ICosts.
Imports HIT.Contract
Imports SellaVia.Common.Functions.StringExtension
Imports System.Runtime.Serialization.Formatters.Binary


<Serializable()>
Public Class Costs
    Implements HIT.Contract.ICosts

    Public Property Price As Double Implements ICosts.Price

    Public Property PercentExpensive As Double Implements ICosts.PercentExpensive

End Class
