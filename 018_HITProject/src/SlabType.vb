' Slab kinds, each tagged with a Description text that differs from its member name.
Imports SellaVia

Public Enum SlabType
    <Description("InSituSlab")>
    CastInSituSlab

    <Description("PrefElementSlab")>
    PrefabricatedSlab
End Enum
