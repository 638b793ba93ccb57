' Uses the inherited Case2 slab inputs unchanged under its own HitGeometryAttribute registration.
Imports SellaVia.Measurement
<Serializable>
<HitGeometryAttribute(2, "Case4", "All")>
Public Class Case4SlabGeometrie
    Inherits Case2SlabGeometrie

End Class
