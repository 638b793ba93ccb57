' Plan graphic identical to ShearReinforcementPlanHit2Legacy; both constructors only forward to
' it.
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports SellaVia.Log

<Obsolete("Basiert auf der Grafikroutine von ShearReinforcementCutHit2Legacy")>
Public Class ShearReinforcementPlanHit1
    Inherits ShearReinforcementPlanHit2Legacy


    Public Sub New()

    End Sub

    Public Sub New(viewPort As vp_Viewport)
        MyBase.New(viewPort)
    End Sub

End Class
