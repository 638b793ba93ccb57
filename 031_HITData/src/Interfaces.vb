' Small interfaces, each exposing one settable dependency, so code that needs only that dependency
' can accept any parameter object carrying it.
Imports HIT.Data.Elements

Public Interface ICustomDataElementFactoryParameter
    Property CustomDataElementFactory As ICustomDataElementFactory
End Interface

Public Interface IHeightOffsetOdCalculationParameter
    Property resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd
End Interface

Public Interface IAngleProviderParameter
    Property AngleProvider As IShearReinforcementAngleProvider
End Interface
