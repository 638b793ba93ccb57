' Sets up a design code with seven concrete grades, three cover options, two slab live-load
' defaults and a value of 1 for _gkBalDefaultValue. All of these are set in the constructor.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 3)>
Public Class PLHIT2DesignCode
    Inherits DesignCode
    Public Overrides ReadOnly Property ID() As String
        Get
            Return "PL HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return "HIT - PL"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 48
        End Get
    End Property
    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "PL"
        End Get
    End Property


    Public Sub New()

        ' Clearing first makes the list hold exactly the seven grades below, in the order they are
        ' added.
        Concrete.Clear()


        Concrete.Add(New Concrete("C20/25", 2.996200000000000E+004))

        Concrete.Add(New Concrete("C25/30", 3.147600000000000E+004))

        Concrete.Add(New Concrete("C30/37", 3.283700000000000E+004))

        Concrete.Add(New Concrete("C35/45", 3.407700000000000E+004))

        Concrete.Add(New Concrete("C40/50", 3.522000000000000E+004))

        Concrete.Add(New Concrete("C45/55", 3.628300000000000E+004))

        Concrete.Add(New Concrete("C50/60", 3.727800000000000E+004))


        ' The cover list is rebuilt with explicit centimetre units: 3, 3.5 and 5 cm.
        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))

        ' The values are appended in this order, so the larger value, 5, comes before 3.5 in the
        ' list.
        _SlabLiveLoadDefaultValues.Add(5)
        _SlabLiveLoadDefaultValues.Add(3.5)

        _gkBalDefaultValue = 1

        _Approval = ""
        _IsHit1 = True

    End Sub



End Class
