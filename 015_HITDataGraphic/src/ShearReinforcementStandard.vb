Imports HIT.Contract
Imports HIT.Contract.Old


''' <summary>
''' Bent shear bar for older element types. All lengths are computed once in the constructor from
''' ds, the bond lengths l1 and l2, the height and the angles in degrees.
''' </summary>
Public Class ShearReinforcementStandard
    Implements IShearReinforcementStandard
    ' Member Schubbewehrung
    Private _Alfa1 As Double
    Private _Alfa2 As Double
    Private _Beta As Double
    Private _ds As Double
    Private _height As Double
    Private _l As Double
    Private _l1 As Double
    Private _l2 As Double
    Private _lm As Double
    Private _mirrored As Boolean
    Private _barType As Integer
    ''' <summary>
    ''' Konstruktor
    ''' </summary>
    ''' <param name="ds">Bewehrungsstabdurchmesser [mm]</param>
    ''' <param name="l1">Klebelänge am Stabanfang</param>
    ''' <param name="l2">Klebelänge am Stabende</param>
    ''' <param name="height">Höhe des Elements (Bauteilhöhe)</param>
    ''' <param name="alfa">Winkel der Start-Schenkels (Bezugspunkt Element-Längsachse)</param>
    ''' <param name="beta">Winkel des Mittelteils der Bewehrung (Bezugspunkt Element-Längsachse)</param>
    ''' <param name="mirrored">Spiegelung der Bewehrung</param>
    Public Sub New(ByVal ds As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal height As Double, ByVal alfa As Double,
                   ByVal beta As Double, ByVal mirrored As Boolean, ByVal barType As Integer)
        ' Übertragung der Werte der Parameterliste auf Member
        _ds = ds
        _l1 = l1
        _l2 = l2
        _height = height
        _Alfa1 = alfa
        ' The one-angle form uses alfa for both legs, so Alfa2 always equals Alfa1.
        _Alfa2 = alfa
        _Beta = beta
        _mirrored = mirrored
        _barType = barType
        ' --------------------------------------------------------------------
        ' Ermittlung Biegeradius und Umrißlänge der Biegung
        ' --------------------------------------------------------------------
        ' Biegeradius Mittelpunkt zum Mittelpunkt des Stabquerschnitts
        ' Bedingt durch eine Standard-Bewehrung ergibt sich dB = 10 * ds
        Dim ra As Double = dBR + _ds / 2
        Dim teta As Double = (_Alfa1 + _Beta) / 180
        ' In Bogenmaß umrechnen
        Dim alfa_ As Double = _Alfa1 / 180 * Math.PI
        Dim beta_ As Double = _Beta / 180 * Math.PI
        ' Ermittlung Lm
        ' Typ 1: Geradestück schräg = deltaY / Math.Tan(beta_)
        Dim deltaY As Double = _height - 2 * ra * (1 - Math.Cos(beta_)) - _ds
        ' Exactly 90 or 270 skips the division by tan(beta), while 89.9 still takes the sloped
        ' branch. Continuing the example with alfa 0: lm ≈ 118.8 + 102.8 = 221.6, and with l1 = l2
        ' = 100, l ≈ 421.6.
        If _Beta <> 90 And _Beta <> 270 Then ' Mittelteil schräg
            ' Bogenanteil
            _lm =
                2 * ra * (Math.Abs(Math.Sin(alfa_)) + Math.Sin(beta_)) + deltaY / Math.Tan(beta_)
        Else ' Mittelteil waagrecht
            ' Bogenanteil
            _lm = 2 * ra * (Math.Abs(Math.Sin(alfa_)) + Math.Sin(beta_))
        End If
        ' So ermitteln wir jetzt die Gesamtlänge der Schubbewehrung
        _l = (_l1 + _l2) * Math.Abs(Math.Cos(alfa_)) + _lm
    End Sub
    ''' <summary>
    ''' Two-angle form: each leg's bend uses its own angle, ra·(|sin alfa1| + |sin alfa2| + 2·sin
    ''' beta). The bond lengths are projected with |cos(alfa1 + alfa2)|.
    ''' </summary>
    Public Sub New(ByVal ds As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal height As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double, ByVal mirrored As Boolean, ByVal barType As Integer)
        ' Übertragung der Werte der Parameterliste auf Member
        _ds = ds
        _l1 = l1
        _l2 = l2
        _height = height
        _Alfa1 = alfa1
        _Alfa2 = alfa2
        _Beta = beta
        _mirrored = mirrored
        _barType = barType
        ' --------------------------------------------------------------------
        ' Ermittlung Biegeradius und Umrißlänge der Biegung
        ' --------------------------------------------------------------------
        ' Biegeradius Mittelpunkt zum Mittelpunkt des Stabquerschnitts
        ' Bedingt durch eine Standard-Bewehrung ergibt sich dB = 10 * ds
        Dim ra As Double = dBR + _ds / 2
        Dim teta As Double = (_Alfa1 + _Beta) / 180
        ' In Bogenmaß umrechnen
        Dim alfa_ As Double = _Alfa1 / 180 * Math.PI
        Dim alfa2_ As Double = _Alfa2 / 180 * Math.PI
        Dim beta_ As Double = _Beta / 180 * Math.PI
        ' Ermittlung Lm
        ' Typ 1: Geradestück schräg = deltaY / Math.Tan(beta_)
        Dim deltaY As Double = _height - 2 * ra * (1 - Math.Cos(beta_)) - _ds
        ' Same horizontal-middle test as in the one-angle constructor.
        If _Beta <> 90 And _Beta <> 270 Then ' Mittelteil schräg
            ' Bogenanteil
            _lm =
                ra * (Math.Abs(Math.Sin(alfa_)) + Math.Abs(Math.Sin(alfa2_)) + 2 * Math.Sin(beta_)) +
                deltaY / Math.Tan(beta_)
        Else ' Mittelteil waagrecht
            ' Bogenanteil
            _lm = ra * (Math.Abs(Math.Sin(alfa_)) + Math.Abs(Math.Sin(alfa2_)) + 2 * Math.Sin(beta_))
        End If
        ' So ermitteln wir jetzt die Gesamtlänge der Schubbewehrung
        _l = (_l1 + _l2) * Math.Abs(Math.Cos(alfa_ + alfa2_)) + _lm
    End Sub
    Public ReadOnly Property Alfa1 As Double Implements IShearReinforcementStandard.Alfa1
        Get
            Return _Alfa1
        End Get
    End Property
    Public ReadOnly Property Alfa2 As Double Implements IShearReinforcementStandard.Alfa2
        Get
            Return _Alfa2
        End Get
    End Property
    Public ReadOnly Property Beta As Double Implements IShearReinforcementStandard.Beta
        Get
            Return _Beta
        End Get
    End Property
    ''' <summary>
    ''' Ten times the bar diameter, for example ds 8 gives 80. The constructors read this before
    ''' deriving ra.
    ''' </summary>
    Public ReadOnly Property dBR As Double Implements IShearReinforcementStandard.dBR
        Get
            Return 10 * _ds
        End Get
    End Property
    Public ReadOnly Property ds As Double Implements IShearReinforcementStandard.ds
        Get
            Return _ds
        End Get
    End Property
    Public ReadOnly Property height As Double Implements IShearReinforcementStandard.height
        Get
            Return _height
        End Get
    End Property
    ''' <summary>
    ''' Die Länge L einer Schubbewehrung inkl. aller Dehnlängen
    ''' </summary>
    Public Overridable ReadOnly Property l As Double Implements IShearReinforcementStandard.l
        Get
            ' The base class returns the length fixed at construction. Derived types override it
            ' to add their end details.
            l = _l
        End Get
    End Property
    Public ReadOnly Property l1 As Double Implements IShearReinforcementStandard.l1
        Get
            Return _l1
        End Get
    End Property
    Public ReadOnly Property l2 As Double Implements IShearReinforcementStandard.l2
        Get
            Return _l2
        End Get
    End Property
    Public ReadOnly Property lm As Double Implements IShearReinforcementStandard.lm
        Get
            Return _lm
        End Get
    End Property

    Public ReadOnly Property mirrored As Boolean Implements IShearReinforcementStandard.mirrored
        Get
            Return _mirrored
        End Get
    End Property

    Public ReadOnly Property BarType As Integer Implements IShearReinforcementStandard.BarType
        Get
            Return _barType
        End Get
    End Property
End Class
