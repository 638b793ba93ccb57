' Serializable holder of three freely settable Double values behind IBuildingPhysics: a thermal
' conductivity, a thermal resistance and a percent difference.
Imports System.Runtime.Serialization.Formatters.Binary
Imports HIT.Contract

<Serializable()>
Public Class BuildingPhysics
    Implements IBuildingPhysics

    Public Property ThermalConductivity_Lamda As Double Implements IBuildingPhysics.ThermalConductivity_Lamda

    Public Property ThermalResistance_R As Double Implements IBuildingPhysics.ThermalResistance_R

    Public Property PercentDifference As Double Implements IBuildingPhysics.PercentDifference

End Class
