' Configures a design code whose constructor sets a steel name, a concrete list starting at
' C25/30, three cover options and one slab live-load default.
Imports SellaVia
Imports SellaVia.Measurement

<HitDesignCode(True, 13, True)>
Public Class BELHIT2DesignCode
    Inherits DesignCode

    Public Overrides ReadOnly Property ID() As String
        Get
            Return "BEL HIT2"
        End Get
    End Property

    Public Overrides Function ToString() As String

        ' EC2CZHIT2DesignCode returns the same display text, so only ID tells the two apart.
        Return "HIT - EC2"
    End Function

    Public Overrides ReadOnly Property ContryCode() As Integer
        Get
            Return 32
        End Get
    End Property

    Public Overrides ReadOnly Property ContryID() As String
        Get
            Return "B"
        End Get
    End Property

    Public Sub New()
        _Steel= "FeB 500"
        ' The list is cleared so that only the six grades added here remain, and the order of the
        ' Add calls becomes the order of the list.
        Concrete.Clear()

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

        ' This value is appended rather than replacing anything, so any live-load value set
        ' earlier stays ahead of it.
        _SlabLiveLoadDefaultValues.Add(4)

        _Approval = "BEL"

        _IsHit1 = True
    End Sub


End Class
