' Configures a design code with seven concrete grades from C20/25 to C50/60, covers of 3, 3.5 and
' 5 cm, a live-load default of 3 and an approval text.
Imports SellaVia
Imports SellaVia.Measurement
<HitDesignCode(True, 8)>
Public Class SIA262HIT2DesignCode
    Inherits DesignCode

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "SIA 262 HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return "HIT - SIA 262"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 41
        End Get
    End Property
    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "CH"
        End Get
    End Property

    Public Sub New()
        ' The base constructor runs before this body, so clearing here discards its entries and
        ' leaves only the grades added below.
        Concrete.Clear()


        Concrete.Add(New Concrete("C20/25", 2.996200000000000E+004))

        Concrete.Add(New Concrete("C25/30", 3.147600000000000E+004))

        Concrete.Add(New Concrete("C30/37", 3.283700000000000E+004))

        Concrete.Add(New Concrete("C35/45", 3.407700000000000E+004))

        Concrete.Add(New Concrete("C40/50", 3.522000000000000E+004))

        Concrete.Add(New Concrete("C45/55", 3.628300000000000E+004))

        Concrete.Add(New Concrete("C50/60", 3.727800000000000E+004))

        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))

        ' The live-load list is not cleared, so 3 is appended after anything already there.
        _SlabLiveLoadDefaultValues.Add(3)

        _Approval = "HP - CH"

        _IsHit1 = True
    End Sub


End Class
