' Typed list of IShearReinforcement items that also implements IShearReinforcementList.
Imports HIT.Contract

<DebuggerVisualizer("")>
Public Class ShearReinforcementList
    Inherits List(Of IShearReinforcement)
    Implements IShearReinforcementList

End Class
