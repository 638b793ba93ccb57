' Defines a design code that replaces the concrete grade list and the cover list with its own
' values. It also sets one slab live-load default, an approval string and the _IsHit1 flag.
Imports SellaVia
Imports SellaVia.Measurement
<HitDesignCode(True, 4, True)>
Public Class EC2CZHIT2DesignCode
    Inherits DesignCode

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "EC2 CZ HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        ' BELHIT2DesignCode returns the same display text, so a list showing ToString cannot tell
        ' the two apart; their ID values differ.
        Return "HIT - EC2"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 42
        End Get
    End Property
    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "CZ"
        End Get
    End Property

    Public Sub New()
        Concrete.Clear()

        ' These values are written with fewer digits than in the other codes, but 2.9962E+004 is
        ' the same 29962 used there.
        Concrete.Add(New Concrete("C20/25", 2.9962E+004))

        Concrete.Add(New Concrete("C25/30", 3.1476E+004))

        Concrete.Add(New Concrete("C30/37", 3.28370E+004))

        Concrete.Add(New Concrete("C35/45", 3.40770E+004))

        Concrete.Add(New Concrete("C40/50", 3.52200E+004))

        Concrete.Add(New Concrete("C45/55", 3.62830E+004))

        Concrete.Add(New Concrete("C50/60", 3.72780E+004))

        _ConcreteCovers.Clear()
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.5, Linear.cm))
        _ConcreteCovers.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm))


        _SlabLiveLoadDefaultValues.Add(4)

        _Approval = "CZ - EC2"

        _IsHit1 = True
    End Sub


End Class
