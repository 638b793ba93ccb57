' Configures a design code that lists six grades starting at C25/30, three covers and one
' live-load default of 3.5. It also sets millimetre units for the main, slab and hHIT lengths.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 12, True)>
Public Class SWEEC2HIT2DesignCode
    Inherits DesignCode

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "SWE EC2 HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return "HIT - EC2-SWE"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 46
        End Get
    End Property

    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "S"
        End Get
    End Property

    Public Sub New()
        Concrete.Clear()

        Concrete.Add(New Concrete("C25/30", 3.147600000000000E+004))

        Concrete.Add(New Concrete("C30/37", 3.283700000000000E+004))

        Concrete.Add(New Concrete("C35/45", 3.407700000000000E+004))


        Concrete.Add(New Concrete("C40/50", 3.522000000000000E+004))

        Concrete.Add(New Concrete("C45/55", 3.628300000000000E+004))

        Concrete.Add(New Concrete("C50/60", 3.727800000000000E+004))


        ' The covers carry explicit cm units, so they are defined independently of the millimetre
        ' units set just after.
        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))
        ' All three linear unit fields get the same unit, Linear.mm; the 3.5 cm cover expressed in
        ' that unit is 35.
        _hHITLinearUnit  = Linear.mm
        _MainLinearUnit = Linear.mm
        _SlabLinearUnit = Linear.mm
        _SlabLiveLoadDefaultValues.Add(3.5)

        _Approval = "SWE"

        _IsHit1 = True
    End Sub

End Class
