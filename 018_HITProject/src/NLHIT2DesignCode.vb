' Configures a design code with its own concrete set, which includes C28/35 and C53/65 but not
' C40/50 or C50/60. The constructor also sets a default cover, two live-load defaults, and
' defaults for _gkBalDefaultValue, balcony and slab concrete, bearing type and support type.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 2, True)>
Public Class NLHIT2DesignCode
    Inherits DesignCode


    Public Overrides ReadOnly Property ID() As String
        Get
            Return "NL HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "HIT-HP/SP - NL"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 31
        End Get
    End Property

    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "NL"
        End Get
    End Property

    Public Sub New()
        Concrete.Clear()

        Concrete.Add(New Concrete("C20/25", 2.996200000000000E+004))

        Concrete.Add(New Concrete("C25/30", 3.147600000000000E+004))

        Concrete.Add(New Concrete("C28/35", 3.230800000000000E+004))

        Concrete.Add(New Concrete("C30/37", 3.283700000000000E+004))

        Concrete.Add(New Concrete("C35/45", 3.407700000000000E+004))

        Concrete.Add(New Concrete("C45/55", 3.628300000000000E+004))

        Concrete.Add(New Concrete("C53/65", 3.784600000000000E+004))
        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))
        ' The default is given in millimetres, so 35 matches the 3.5 cm cover entry just added.
        ConcreteCoverDefault.Value(Linear.mm) = 35

        _gkBalDefaultValue = 0.7
        _WeightOfCoverDefault = 0.0#
        ' Both values are appended in this order, 2 then 2.5, after any existing entries.
        _SlabLiveLoadDefaultValues.Add(2)
        _SlabLiveLoadDefaultValues.Add(2.5)

        ' These names match grades added above; removing or renaming C30/37 or C45/55 would leave
        ' a default that names no listed grade.
        _ConcreteSlabSiteDefault = "C30/37"
        _ConcreteBalconyDefault = "C45/55"

        _BearingTypeDefault = BearingPieceType.Multipiece
        _SupportTypeDefault = SupportType.Hinged
        _Approval = "NL - EC2"
        _IsHit1 = True

    End Sub


End Class
