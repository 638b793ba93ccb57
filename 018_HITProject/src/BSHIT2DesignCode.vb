' Configures a design code with eight concrete grades, covers of 3, 3.5 and 5 cm, one live-load
' default and an approval text. All of these are set in the constructor after the base constructor
' has run.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 10, True)>
Public Class BSHIT2DesignCode
    Inherits DesignCode

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "BS HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return "HIT - EC2-GB"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 44
        End Get
    End Property
    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "GB"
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

        ' C32/40 is added last, so it sits eighth, after C50/60, and position in the list does not
        ' follow strength.
        Concrete.Add(New Concrete("C32/40", 3.335000000000000E+004))


        ' The covers are cleared and rebuilt with explicit centimetre units, so each entry carries
        ' its own unit.
        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))

        _SlabLiveLoadDefaultValues.Add(4)

        _Approval = "GB"

        _IsHit1 = True
    End Sub

End Class
