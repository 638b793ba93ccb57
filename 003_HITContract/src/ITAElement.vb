''' <summary>
''' Sorts through IComparable(Of ITAElement). The comparison rule lives in the implementation.
''' </summary>
Public Interface ITAElement
    Inherits IHitElement, IComparable(Of ITAElement) 'Diskriminator in der Listy für die Generika (Muss das überhaupt gemacht werden?!)

    Property StaticForces As ITAForces

End Interface

Public Interface ITAForces
    Inherits IStaticForces

    Property Name As String

End Interface
