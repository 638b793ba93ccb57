' Configures a design code with fifteen concrete entries named by numbers from 3000 to 10000 in
' steps of 500. The constructor also sets three cover options, a 35 mm default cover and a steel
' text. It uses inch-based length units with matching load, moment, stiffness and modulus units.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 2, True)>
Public Class USHIT2DesignCode
    Inherits DesignCode


    Public Overrides ReadOnly Property ID() As String
        Get
            Return "US HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "HIT - ICC AC-464"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            ' This code shares ContryCode 0 with ETAHIT2DesignCode; ContryID "US" and ID separate
            ' the two.
            Return 0
        End Get
    End Property

    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "US"
        End Get
    End Property

    Public Sub New()
        Concrete.Clear()

        ' Each step of 500 in the name raises the second argument, from 21526 for "3000" to 39300
        ' for "10000". The entries are added in ascending order.
        Concrete.Add(New Concrete("3000", 2.152600000000000E+004))
        Concrete.Add(New Concrete("3500", 2.325000000000000E+004))
        Concrete.Add(New Concrete("4000", 2.485600000000000E+004))
        Concrete.Add(New Concrete("4500", 2.636300000000000E+004))
        Concrete.Add(New Concrete("5000", 2.778900000000000E+004))
        Concrete.Add(New Concrete("5500", 2.914600000000000E+004))
        Concrete.Add(New Concrete("6000", 3.044200000000000E+004))
        Concrete.Add(New Concrete("6500", 3.168500000000000E+004))
        Concrete.Add(New Concrete("7000", 3.288100000000000E+004))
        Concrete.Add(New Concrete("7500", 3.403500000000000E+004))
        Concrete.Add(New Concrete("8000", 3.515100000000000E+004))
        Concrete.Add(New Concrete("8500", 3.623300000000000E+004))
        Concrete.Add(New Concrete("9000", 3.728300000000000E+004))
        Concrete.Add(New Concrete("9500", 3.830500000000000E+004))
        Concrete.Add(New Concrete("10000", 3.930000000000000E+004))

        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))

        _SlabLiveLoadDefaultValues.Add(4)

        _Approval = "ICC ESR-3799"
        _IsHit1 = True

        ' Inch is used for all three linear unit fields here, while the cover list keeps its cm
        ' units.
        _hHITLinearUnit = Linear.Inch
        _MainLinearUnit = Linear.Inch
        _SlabLinearUnit = Linear.Inch


        _LineloadUnit = Lineload.lbf_ft
        _LineMomentUnit = LineMoment.lbfft_ft
        _DistributedloadUnit = Distributedload.psf
        ' The modulus unit field takes a Distributedload unit, ksi, which is the same unit kind
        ' used above for area loads in psf.
        _EModulUnit = Distributedload.ksi
        _CvzSpringStiffnessUnit = SpringStiffness.kip_ft_ft
        _CmTorsionalStiffnessUnit = TorsionalStiffness.kipft_deg_ft
        ' The default is set through the millimetre unit, so it is 35 mm, about 1.38 in, matching
        ' the 3.5 cm cover entry.
        ConcreteCoverDefault.Value(Linear.mm) = 35
        _Steel = "B500B; fy = 72.5 ksi"
    End Sub


End Class
