' Sets up a design code with seven concrete grades from C20/25 to C50/60, three cover options and
' a default cover. It also sets a live-load default and an approval text.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 0)>
Public Class DIN10451HIT2DesignCode
    Inherits DesignCode

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "DIN 1045-1 HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return "HIT - EC2-D"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 49
        End Get
    End Property
    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "D"
        End Get
    End Property

    Public Sub New()
        Concrete.Clear()

        Concrete.Add(New Concrete("C20/25", 2.996200000000000E+004))

        Concrete.Add(New Concrete("C25/30", 3.147600000000000E+004))

        Concrete.Add(New Concrete("C30/37", 3.283700000000000E+004))

        Concrete.Add(New Concrete("C35/45", 3.407700000000000E+004))

        Concrete.Add(New Concrete("C40/50", 3.522000000000000E+004))

        Concrete.Add(New Concrete("C45/55", 3.628300000000000E+004))

        Concrete.Add(New Concrete("C50/60", 3.727800000000000E+004))


        ' The cover list is cleared and refilled in ascending order: 3 cm, 3.5 cm, 5 cm.
        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))
        ' The default is written through the millimetre unit, so 35 here equals the 3.5 cm entry
        ' above. Changing one without the other leaves a default that is not in the list.
        ConcreteCoverDefault.Value(Linear.mm) = 35
        _SlabLiveLoadDefaultValues.Add(4)

        _Approval = "EC2-D"

        _IsHit1 = True

    End Sub


End Class
