' Contract for generators: clearing, setup, net, bearing, load and combination steps.
Imports SellaVia.Measurement
Imports HIT.Project

Public Interface IFemGeneration

    Sub Clear()

    Sub Init()
    Sub NetGen()
    Sub BearGen()
    Sub LoadGen()
    Sub CombiGen()
End Interface
