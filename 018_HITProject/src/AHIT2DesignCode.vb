' Defines a design code whose constructor replaces the inherited concrete grade list and cover
' list with its own entries. It also appends one slab live-load default, sets an approval text and
' sets _IsHit1 to False. ID returns the key string and ToString the display text.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 6)>
Public Class AHIT2DesignCode
    Inherits DesignCode

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "A HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        Return "HIT - EC2-A"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 43
        End Get
    End Property
    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "A"
        End Get
    End Property

    Public Sub New()
        ' The base constructor runs before this body, so clearing here discards whatever it put in
        ' the list and leaves only the seven grades added below.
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

        ' This list is not cleared first, so 4 is appended after any value already present.
        _SlabLiveLoadDefaultValues.Add(4)

        _Approval = "EC2-A"

        _IsHit1 = False
    End Sub


End Class
