' Configures a design code whose ContryCode is 0. Its constructor sets eight concrete grades,
' three cover options, one live-load default and an approval reference.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 0)>
Public Class ETAHIT2DesignCode
    Inherits DesignCode
    Public Overrides ReadOnly Property ID() As String
        Get
            Return "ETA HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return "HIT - EC2-ETA"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            ' USHIT2DesignCode also returns 0, so this number alone does not identify the code;
            ' ContryID and ID differ.
            Return 0
        End Get
    End Property
    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "EU"
        End Get
    End Property
    Public Sub New()

        ' Clear runs first, so any grades from the base constructor are discarded before the eight
        ' below are added.
        Concrete.Clear()


        Concrete.Add(New Concrete("C20/25", 2.996200000000000E+004))

        Concrete.Add(New Concrete("C25/30", 3.147600000000000E+004))

        Concrete.Add(New Concrete("C30/37", 3.283700000000000E+004))

        Concrete.Add(New Concrete("C35/45", 3.407700000000000E+004))

        Concrete.Add(New Concrete("C40/50", 3.522000000000000E+004))

        Concrete.Add(New Concrete("C45/55", 3.628300000000000E+004))

        Concrete.Add(New Concrete("C50/60", 3.727800000000000E+004))

        ' This grade is appended after C50/60, so list position does not follow grade order.
        Concrete.Add(New Concrete("C32/40", 3.335000000000000E+004))

        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))

        _SlabLiveLoadDefaultValues.Add(4)

        _Approval = "ETA-18/0189"

        _IsHit1 = True
    End Sub


End Class
