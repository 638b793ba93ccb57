''' <summary>
''' Sorts through IComparable(Of ITAElement). The comparison rule lives in the implementation.
''' </summary>
Public Interface ITAElement
    Inherits IHitElement, IComparable(Of ITAElement) 'Diskriminator in der Listy für die Generika (Muss das überhaupt gemacht werden?!)

    Property StaticForces As ITAForces
    Shadows Property IsElementOnTheHead As Boolean

End Interface

Public Interface ITAForces
    Inherits IStaticForces, ICloneable

    Property Name As String

End Interface
