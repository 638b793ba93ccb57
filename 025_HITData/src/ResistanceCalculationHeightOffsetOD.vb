Imports System.Text.RegularExpressions
Imports SellaVia.Measurement
Imports HIT.Contract
''' <summary>
''' Every Calculation call overwrites the result fields, so one instance must not serve two
''' calculations at the same time.
''' </summary>
<Obsolete("Stateful")> _
Public Class ResistanceCalculationHeightOffsetOD

    Implements IResistanceCalculationHeightOffsetOd

#Region "Properties"

    Protected m_VRd As Double
    Protected m_VRd_Minus As Double
    Protected m_MRd As Double
    Protected m_MRd_Minus As Double
    Protected m_Asreq_1M As Double
    Protected m_Asreq_1M_Minus As Double
    Protected m_FcEd As Double
    Protected m_FcEd_Minus As Double
    Protected m_FcRd As Double
    Protected m_FcRd_Minus As Double
    Protected m_Asprov_1M As Double
    Protected m_Beta As Double

    ''' <summary>
    ''' Largest checked utilisation ratio of the last calculation; 9999 means no valid result.
    ''' </summary>
    Public ReadOnly Property Beta() As Double Implements IResistanceCalculationHeightOffsetOd.Beta
        Get
            Return m_Beta
        End Get
    End Property

#End Region

    Public ReadOnly Property VRd As Double Implements IResistanceCalculationHeightOffsetOd.VRd
        Get
            Return m_VRd
        End Get
    End Property

    ''' <summary>
    ''' The _Minus results are filled only by CalculationMD; the other calculations leave them as
    ''' they were.
    ''' </summary>
    Public ReadOnly Property VRd_Minus As Double Implements IResistanceCalculationHeightOffsetOd.VRd_Minus
        Get
            Return m_VRd_Minus
        End Get
    End Property

    Public ReadOnly Property MRd As Double Implements IResistanceCalculationHeightOffsetOd.MRd
        Get
            Return m_MRd
        End Get
    End Property

    Public ReadOnly Property MRd_Minus As Double Implements IResistanceCalculationHeightOffsetOd.MRd_Minus
        Get
            Return m_MRd_Minus
        End Get
    End Property

    Public ReadOnly Property FcEd As Double Implements IResistanceCalculationHeightOffsetOd.FcEd
        Get
            Return m_FcEd
        End Get
    End Property

    Public ReadOnly Property FcEd_Minus As Double Implements IResistanceCalculationHeightOffsetOd.FcEd_Minus
        Get
            Return m_FcEd_Minus
        End Get
    End Property

    Public ReadOnly Property FcRd As Double Implements IResistanceCalculationHeightOffsetOd.FcRd
        Get
            Return m_FcRd
        End Get
    End Property

    Public ReadOnly Property FcRd_Minus As Double Implements IResistanceCalculationHeightOffsetOd.FcRd_Minus
        Get
            Return m_FcRd_Minus
        End Get
    End Property

    Public ReadOnly Property Asreq_1M As Double Implements IResistanceCalculationHeightOffsetOd.Asreq_1M
        Get
            Return m_Asreq_1M
        End Get
    End Property

    Public ReadOnly Property Asreq_1M_Minus As Double Implements IResistanceCalculationHeightOffsetOd.Asreq_1M_Minus
        Get
            Return m_Asreq_1M_Minus
        End Get
    End Property

    Public ReadOnly Property Asprov_1M As Double Implements IResistanceCalculationHeightOffsetOd.Asprov_1M
        Get
            Return m_Asprov_1M
        End Get
    End Property

    ''' <summary>
    ''' Positiver Momentenberechnung
    ''' </summary>
    ''' <param name="concrete">Beton als String</param>
    ''' <param name="b">Bauteilbreite in mm</param>
    ''' <param name="h_cv">Abstand Oberkante bis Mitte Bewehrung in mm</param>
    ''' <param name="nTB">Anzahl der Bewehrungsstäbe in cm</param>
    ''' <param name="nCSB">Anzahl der Schubbewehrungsbügel in Steifen cm</param>
    ''' <param name="dsTB">Durchmesser der Bewehrung in mm</param>
    ''' <param name="mEd_KNm_m">Eintragendes Moment</param>
    ''' <param name="vEd_kN_m">Eintragende Querkraft</param>
    Public Overridable Sub CalculationMV(concrete As String, hpsp As EInsulatingWidth, b As Double, h_cv As Double,
               ByVal nTB As Integer, ByVal nCSB As Integer, ByVal dsTB As Double, ByVal mEd_KNm_m As Double, ByVal vEd_kN_m As Double)

        'Initialisierung der Werte
        m_MRd = 0
        ' Results are cleared first so an early return leaves zeros with Beta 9999.
        m_VRd = 0
        m_Asreq_1M = 0
        m_FcEd = 0
        m_FcRd = 0
        m_Asprov_1M = 0
        m_Beta = 0

        'Notwendigkeit der Berechnung überprüfen
        'Wenn keine Schubbewehrung vorhanden -> Keine Berechnung
        nCSB = Math.Max(nCSB, 0)

        'Decoded Concrete
        Dim decodedConcrete As Match = Regex.Match(concrete, "C ?(?<fck>\d{2})/?\d{2}")
        'Wenn der Beton nicht zum Programm passt = Keine Berechnung
        If Not decodedConcrete.Success Then
            ' 9999 marks an unusable concrete string; all other results stay 0.
            m_Beta = 9999
            Return
        End If

        'Berechnung successive mit Schubbewehrung
        Dim ascs As Double = nCSB / b * 1000
        ' Counts are turned into counts per metre of width b in mm, e.g. 4 over b = 500 gives 8. b
        ' = 0 makes every result non-finite.
        Dim asls As Double = nTB / b * 1000

        'paramters zur Berechnung
        Dim concreteStrength As Double = Convert.ToDouble(decodedConcrete.Groups("fck").Value)
        ' fck is a whole number from the regex, so the threshold sends C20 and below to the lower
        ' values and C25 upwards to the higher ones.
        Dim fctm As Double = If(concreteStrength > 20.001, 797, 680)
        ' tauRdc, deltaD and kFaktor distinguish only _80mm from every other insulation width.
        Dim tauRdc As Double = If(concreteStrength > 20.001, If(hpsp = EInsulatingWidth.HP, 14.488636363636363, 17 / 1.6), If(hpsp = EInsulatingWidth.HP, 12.363636363636363, 9.066666666666666))
        Dim deltaD As Double = If(hpsp = EInsulatingWidth.HP, 110, 150)
        Dim kFaktor As Double = If(hpsp = EInsulatingWidth.HP, 132, 120)
        ' e.g. 3 stirrups give 411, capped at a width b of 400.
        Dim s As Double = Math.Min(nCSB * 137, b)
        Dim phi As Double = Math.PI / 4 * dsTB ^ 2
        ' Loads are converted to Nmm and N so all following formulas work in N and mm.
        Dim mEd As Double = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Convert(mEd_KNm_m, PointMoment.kNm, PointMoment.Nmm)
        Dim vEd As Double = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Convert(vEd_kN_m, Pointload.kN, Pointload.N)

        'Zuggurtkraft
        m_Asprov_1M = phi * asls
        Dim z As Double = h_cv - dsTB / 2
        ' x is the larger of the moment root and the shear root, capped at 83. With nCSB = 0, ascs
        ' is 0, the roots become NaN, Math.Max and Math.Min pass the NaN on, and the final check
        ' sets Beta to 9999.
        Dim x As Double = Math.Min(83, Math.Max(z - 15 - Math.Sqrt((z - 15) ^ 2 - mEd / (fctm * ascs)), 41.5 - Math.Sqrt(41.5 ^ 2 - vEd / (tauRdc * ascs))))
        ' ZG feeds VRd, MRd and Asreq; VRd is scaled by 1/1000 and MRd by 1/1,000,000, matching
        ' the earlier N and Nmm conversions.
        Dim ZG As Double = 2 * x * ascs * fctm

        'Querkraftaufnehmende Bügel
        m_VRd = Math.Min(ascs * 16, Math.Abs(ZG) * (83 - x) / deltaD / 1000)

        'Momentaufnehmende Bewehrung
        m_MRd = ZG * (h_cv - dsTB / 2 - 15 - x / 2) / 1000000
        ' 500 / 1.15 is about 434.78, so ZG = 100000 gives Asreq about 230.
        m_Asreq_1M = ZG / (500 / 1.15)

        'Verankerung positive arme
        m_FcEd = (0.25 * ZG) + vEd
        ' FcRd does not depend on the loads. In VB 1 / 4 is 0.25, not integer 0. e.g. kFaktor 120,
        ' fck 25, s 411, b 1000 gives 120 * 2.236 * 411 * 0.7, about 77200.
        m_FcRd = kFaktor * concreteStrength ^ (1 / 4) * s * 1 * (1000 / b) * 0.7

        'Neue Auslastung
        If m_MRd <> 0 And m_VRd <> 0 And m_FcRd <> 0 And m_Asreq_1M <> 0 Then
            ' Only the anchorage ratio enters Beta; if any of the four results is 0, Beta stays 0.
            m_Beta = Math.Max(m_Beta, m_FcEd / m_FcRd)
        End If

        'Check if anything wents wrong 
        If Double.IsNaN(m_VRd) Or
            Double.IsNaN(m_MRd) Or
            Double.IsNaN(m_Asreq_1M) Or
            Double.IsNaN(m_FcEd) Or
            Double.IsNaN(m_FcRd) Or
            Double.IsInfinity(m_Beta) Then
            ' NaN in a result or Infinity in Beta is reported as 9999.
            m_Beta = 9999
        End If

    End Sub

    ''' <summary>
    ''' Berechnung der Resistenzein ZV-Querkraft
    ''' </summary>
    ''' <param name="concrete">BetonSktring (Format: C 25/30)</param>
    ''' <param name="b">Bauteilbreite in mm</param>
    ''' <param name="h">Bauteildicke in mm</param>
    ''' <param name="nSB">Anzahl der Schubbewehrungsbügel</param>
    ''' <param name="nCSB">Anzahl der Schubbewehrungsbügel in Steifen</param>
    ''' <param name="dsSB">Durchmesser der Schubbewehrungsbügel in mm</param>
    ''' <param name="alpha_SB">"Neigung der Schubbewehrungsbügel in °"</param>
    ''' <param name="vEd_kN_m">"Eintragende Querkraft in kN"</param>
    Public Overridable Sub CalculationZVX(concrete As String, hpsp As EInsulatingWidth, b As Double, h As Double,
                   ByVal nSB As Integer, ByVal nCSB As Integer, ByVal dsSB As Double,
                   ByVal alpha_SB As Double, ByVal vEd_kN_m As Double) Implements IResistanceCalculationHeightOffsetOd.CalculationZVX

        ' Results are read from the properties after this call.
        CalculationZV(concrete, hpsp, b, h, nSB, nCSB, dsSB, alpha_SB, vEd_kN_m)

    End Sub

    ''' <summary>
    ''' Berechnung für die Positiven und negativen Momente
    ''' </summary>
    ''' <param name="concrete">Beton als String</param>
    ''' <param name="b">Bauteilbreite in mm</param>
    ''' <param name="h_cv">Abstand Oberkante bis Mitte Bewehrung in mm</param>
    ''' <param name="nTB">Anzahl der Bewehrungsstäbe in cm</param>
    ''' <param name="nCSB_p">Anzahl der Schubbewehrungsbügel in Steifen cm</param>
    ''' <param name="nCSB_n">Anzahl der Schubbewehrungsbügel in Steifen cm</param>
    ''' <param name="dsTB">Durchmesser der Bewehrung in mm</param>
    ''' <param name="mEd_KNm_m">Eintragendes Moment</param>
    ''' <param name="vEd_Plus_kN_m">Eintragende positive Querkraft</param>
    ''' <param name="vEd_Minus_kN_m">Eintragende negative Querkraft</param>
    Public Sub CalculationMD(concrete As String, hpsp As EInsulatingWidth, b As Double, h_cv As Double,
               ByVal nTB As Integer, ByVal nCSB_p As Integer, ByVal nCSB_n As Integer, ByVal dsTB As Double, ByVal mEd_KNm_m As Double, ByVal vEd_Plus_kN_m As Double, ByVal vEd_Minus_kN_m As Double)

        'Initialisierung der Werte
        m_Asreq_1M = 0
        m_Asprov_1M = 0
        m_MRd = 0
        m_VRd = 0
        m_FcEd = 0
        m_FcRd = 0
        m_Beta = 0

        ' Both directions are filled here, so the _Minus results are cleared too.
        m_MRd_Minus = 0
        m_VRd_Minus = 0
        m_FcEd_Minus = 0
        m_FcRd_Minus = 0
        m_Asreq_1M_Minus = 0

        'Notwendigkeit der Berechnung überprüfen
        'Wenn keine Schubbewehrung vorhanden -> Keine Berechnung
        nCSB_p = Math.Max(nCSB_p, 0)

        'Wenn keine Schubbewehrung vorhanden -> Keine Berechnung
        nCSB_n = Math.Max(nCSB_n, 0)

        'Decoded Concrete
        Dim decodedConcrete As Match = Regex.Match(concrete, "C ?(?<fck>\d{2})/?\d{2}")
        'Wenn der Beton nicht zum Programm passt = Keine Berechnung
        If Not decodedConcrete.Success Then
            m_Beta = 9999
            Return
        End If

        'Berechnung successive mit Schubbewehrung
        Dim ascsp As Double = nCSB_p / b * 1000
        Dim ascsn As Double = nCSB_n / b * 1000
        Dim asls As Double = nTB / b * 1000

        'paramters zur Berechnung
        Dim concreteStrength As Double = Convert.ToDouble(decodedConcrete.Groups("fck").Value)
        Dim fctm As Double = If(concreteStrength > 20.001, 797, 680)
        Dim tauRdc As Double = If(concreteStrength > 20.001, If(hpsp = EInsulatingWidth.HP, 14.488636363636363, 17 / 1.6), If(hpsp = EInsulatingWidth.HP, 12.363636363636363, 9.066666666666666))
        Dim deltaD As Double = If(hpsp = EInsulatingWidth.HP, 110, 150)
        Dim kFaktor As Double = If(hpsp = EInsulatingWidth.HP, 132, 120)
        ' Like MV and ZV, s uses the stirrup counts, here of both arms, e.g. 4 + 4 gives
        ' 8 * 137 = 1096, capped at b.
        Dim s As Double = Math.Min((nCSB_p + nCSB_n) * 137, b)
        Dim phi As Double = Math.PI / 4 * dsTB ^ 2
        Dim mEd As Double = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Convert(mEd_KNm_m, PointMoment.kNm, PointMoment.Nmm)
        Dim vEd As Double = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Convert(vEd_Plus_kN_m, Pointload.kN, Pointload.N)
        Dim vEd_minus As Double = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Convert(vEd_Minus_kN_m, Pointload.kN, Pointload.N)

        'Zuggurtkraft
        m_Asprov_1M = phi * asls
        Dim z As Double = h_cv - dsTB / 2
        Dim x As Double

        'Positiv
        x = Math.Min(83, Math.Max(z - 15 - Math.Sqrt((z - 15) ^ 2 - mEd / (fctm * (ascsp + ascsn))), 41.5 - Math.Sqrt(41.5 ^ 2 - Math.Abs(vEd) / (tauRdc * ascsp))))

        ' x uses both arms in the moment root but only ascsp in the shear root. nCSB_p = 0 makes
        ' that root NaN, which the final check turns into 9999.
        Dim ZGp As Double = 2 * x * (ascsp + ascsn) * fctm

        'Querkraftaufnehmende Bügel
        m_VRd = Math.Min(ascsp * 16, Math.Abs(ZGp) * (83 - x) / deltaD / 1000)

        'Momentaufnehmende Bewehrung
        m_MRd = ZGp * (h_cv - dsTB / 2 - 15 - x / 2) / 1000000
        m_Asreq_1M = ZGp / (500 / 1.15)

        'Verankerung positive arme
        m_FcEd = (0.25 * ZGp) + vEd
        m_FcRd = kFaktor * concreteStrength ^ (1 / 4) * s * 1 * (1000 / b) * 0.7

        'negativ x_min
        Dim xminus As Double = Math.Min(83, Math.Max(z - 15 - Math.Sqrt((z - 15) ^ 2 - mEd / (fctm * (ascsp + ascsn))), 41.5 - Math.Sqrt(41.5 ^ 2 - Math.Abs(vEd_minus) / (tauRdc * ascsn))))

        ' With nCSB_n = 0, ascsn is 0, xminus becomes NaN and Beta ends as 9999 through
        ' FcEd_Minus.
        Dim ZGm As Double = 2 * xminus * (ascsp + ascsn) * fctm

        'Querkraftaufnehmende Bügel Negativ
        m_VRd_Minus = Math.Min(ascsn * 16, Math.Abs(ZGm) * (83 - xminus) / deltaD / 1000)

        'Momentaufnehmende  Bewehrung
        m_MRd_Minus = ZGm * (h_cv - dsTB / 2 - 15 - xminus / 2) / 1000000
        m_Asreq_1M_Minus = ZGm / (500 / 1.15)

        'Verankerung negative arme
        m_FcEd_Minus = (0.25 * ZGm) + Math.Abs(vEd_minus)
        ' Same formula and inputs as FcRd, so both values are equal.
        m_FcRd_Minus = kFaktor * concreteStrength ^ (1 / 4) * s * 1 * (1000 / b) * 0.7

        'Neue Auslastung
        If m_MRd <> 0 And m_VRd <> 0 And m_FcRd <> 0 And m_Asreq_1M <> 0 Then
            ' Both anchorage ratios use m_FcRd, and Beta takes the larger. Only the positive-arm
            ' results decide whether this runs. FcEd adds vEd with its sign; FcEd_Minus adds the
            ' absolute value.
            m_Beta = Math.Max(m_Beta, m_FcEd / m_FcRd)
            m_Beta = Math.Max(m_Beta, m_FcEd_Minus / m_FcRd)
        End If

        'Check if anything wents wrong 
        If Double.IsNaN(m_VRd) Or
            Double.IsNaN(m_MRd) Or
            Double.IsNaN(m_Asreq_1M) Or
            Double.IsNaN(m_Asreq_1M_Minus) Or
            Double.IsNaN(m_FcEd) Or
            Double.IsNaN(m_FcEd_Minus) Or
            Double.IsNaN(m_FcRd) Or
            Double.IsInfinity(m_Beta) Then
            m_Beta = 9999
        End If

    End Sub

    ''' <summary>
    ''' Berechnung der Resistenzein ZV-Querkraft
    ''' </summary>
    ''' <param name="concrete">BetonSktring (Format: C 25/30)</param>
    ''' <param name="b">Bauteilbreite in mm</param>
    ''' <param name="h">Bauteildicke in mm</param>
    ''' <param name="nSB">Anzahl der Schubbewehrungsbügel</param>
    ''' <param name="nCSB">Anzahl der Schubbewehrungsbügel in Steifen</param>
    ''' <param name="dsSB">Durchmesser der Schubbewehrungsbügel in mm</param>
    ''' <param name="alpha_SB">"Neigung der Schubbewehrungsbügel in °"</param>
    ''' <param name="vEd_kN_m">"Eintragende Querkraft in kN"</param>
    Private Sub CalculationZV(concrete As String, hpsp As EInsulatingWidth, b As Double, h As Double,
                   ByVal nSB As Integer, ByVal nCSB As Integer, ByVal dsSB As Double,
                   ByVal alpha_SB As Double, ByVal vEd_kN_m As Double)

        'Initialisierung der Werte
        m_Asreq_1M = 0
        m_Asprov_1M = 0
        m_MRd = 0
        m_VRd = 0
        m_FcEd = 0
        m_FcRd = 0
        m_Beta = 0

        'Notwendigkeit der Berechnung überprüfen
        'Wenn keine Schubbewehrung vorhanden -> Keine Berechnung
        nCSB = Math.Max(nCSB, 0)

        'Decoded Concrete
        Dim decodedConcrete As Match = Regex.Match(concrete, "C ?(?<fck>\d{2})/?\d{2}")
        'Wenn der Beton nicht zum Programm passt = Keine Berechnung
        If Not decodedConcrete.Success Then
            m_Beta = 9999
            Return
        End If

        'Berechnung successive mit Schubbewehrung
        Dim ascs As Double = nCSB / b * 1000
        Dim asls As Double = nSB / b * 1000

        'paramters zur Berechnung
        Dim concreteStrength As Double = Convert.ToDouble(decodedConcrete.Groups("fck").Value)
        Dim fctm As Double = If(concreteStrength > 20.001, 797, 680)
        Dim tauRdc As Double = If(concreteStrength > 20.001, If(hpsp = EInsulatingWidth.HP, 14.488636363636363, 17 / 1.6), If(hpsp = EInsulatingWidth.HP, 12.363636363636363, 9.066666666666666))
        Dim deltaD As Double = If(hpsp = EInsulatingWidth.HP, 110, 150)
        Dim kFaktor As Double = If(hpsp = EInsulatingWidth.HP, 132, 120)
        Dim s As Double = Math.Min(nCSB * 137, b)
        Dim phi As Double = Math.PI / 4 * dsSB ^ 2
        Dim vEd As Double = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Convert(vEd_kN_m, Pointload.kN, Pointload.N)

        'Zuggurtkraft
        m_Asprov_1M = phi * asls
        Dim z As Double = dsSB / 2
        ' This fixed h_cv is used only in the second bound for x and in VRdMax2; h is not read.
        Dim h_cv As Double = 16000
        ' alpha_SB is in degrees. Near 90 cos_alpha approaches 0 and ZG_cos grows without bound.
        ' At 0, tan_alpha is 0 and the second bound for x divides by zero.
        Dim tan_alpha As Double = Math.Tan(alpha_SB * Math.PI / 180)
        Dim cos_alpha As Double = Math.Cos(alpha_SB * Math.PI / 180)

        'Berechnung VRd mit und ohne Steg-Verdübelung
        If nCSB = 0 Then

            'Zugkraft in der schräg liegenden SB
            Dim fsy_d_2 As Double = 435
            Dim As_90 As Double = Math.PI / 4 * dsSB ^ 2
            ' e.g. dsSB = 8 gives 50.27 * 435 / 1000 = 21.87 per bar; 4 bars over b = 1000 at 45
            ' degrees give VRd of about 61.9.
            Dim fSd As Double = As_90 * fsy_d_2 / 1000

            'Querkraftabtragung in der Zugzone durch schräg liegende Schubbewehrung
            m_VRd = nSB * fSd / b * 1000 * Math.Sin(alpha_SB * Math.PI / 180)
            ' In this branch only VRd, Beta and Asprov_1M are set. VRd 0 with a nonzero load gives
            ' Infinity, reported as 9999.
            m_Beta = vEd_kN_m / m_VRd

            'Check if anything wents wrong 
            If Double.IsNaN(m_VRd) Or
                Double.IsInfinity(m_Beta) Then
                m_Beta = 9999
            End If

        Else

        'Iteration über x
        Dim x As Double = Math.Min(83, Math.Max(41.5 + deltaD / 2 * tan_alpha - Math.Sqrt((41.5 + deltaD / 2 * tan_alpha) ^ 2 - vEd / (tauRdc * ascs)), (vEd - ascs * h_cv) / (2 * ascs * fctm * tan_alpha)))

        'Max. Zugzonenkraft Positiv 
        Dim ZGp As Double = 2 * x * ascs * fctm
        Dim ZG_cos As Double = ZGp / cos_alpha

        'Querkraftaufnehmende Bügel
        Dim VRdMin As Double = Math.Abs(ZGp) * Math.Max(41.5, 83 - x) / deltaD / 1000

        'Momentaufnehmende Bewehrung
        m_VRd = CalculationZV_VRd(concrete, hpsp, b, h, nSB, nCSB, dsSB, alpha_SB, vEd_kN_m)
        ' No moment resistance applies in this case; MRd is reported as 0.
        m_MRd = 0
        m_Asreq_1M = ZG_cos / (500 / 1.15)

        'Verankerung positive arme
        m_FcEd = (0.25 * ZGp) + VRdMin * 1000
        m_FcRd = kFaktor * concreteStrength ^ (1 / 4) * s * 1 * (1000 / b) * 0.7

        If m_VRd <> 0 And
            m_FcRd <> 0 And
            m_Asreq_1M <> 0 Then
            ' Beta combines the reinforcement ratio and the anchorage ratio. nSB = 0 gives Asprov
            ' 0 and an Infinity ratio, reported as 9999.
            m_Beta = 0
            m_Beta = Math.Max(m_Beta, m_Asreq_1M / m_Asprov_1M)
            m_Beta = Math.Max(m_Beta, m_FcEd / m_FcRd)
        End If

        'Check if anything wents wrong 
        If Double.IsNaN(m_VRd) Or
            Double.IsNaN(m_MRd) Or
            Double.IsNaN(m_Asreq_1M) Or
            Double.IsNaN(m_FcEd) Or
            Double.IsNaN(m_FcRd) Or
            Double.IsInfinity(m_Beta) Then
            m_Beta = 9999
        End If

        End If

    End Sub


    ''' <summary>
    ''' Berechnung der Resistenzein ZV-Querkraft
    ''' </summary>
    ''' <param name="concrete">BetonSktring (Format: C 25/30)</param>
    ''' <param name="b">Bauteilbreite in mm</param>
    ''' <param name="h">Bauteildicke in mm</param>
    ''' <param name="nSB">Anzahl der Schubbewehrungsbügel</param>
    ''' <param name="nCSB">Anzahl der Schubbewehrungsbügel in Steifen</param>
    ''' <param name="dsSB">Durchmesser der Schubbewehrungsbügel in mm</param>
    ''' <param name="alpha_SB">"Neigung der Schubbewehrungsbügel in °"</param>
    ''' <param name="vEd_kN_m">"Eintragende Querkraft in kN"</param>
    Private Function CalculationZV_VRd(concrete As String, hpsp As EInsulatingWidth, b As Double, h As Double,
                ByVal nSB As Integer, ByVal nCSB As Integer, ByVal dsSB As Double,
                ByVal alpha_SB As Double, ByVal vEd_kN_m As Double) As Double

        ' x, x3 and ratio start at 0, so the first pass of each loop takes the stepping-up branch.
        Dim x As Double
        Dim x3 As Double
        Dim ratio As Double

        'Decoded Concrete
        Dim decodedConcrete As Match = Regex.Match(concrete, "C ?(?<fck>\d{2})/?\d{2}")
        'Wenn der Beton nicht zum Programm passt = Keine Berechnung
        If Not decodedConcrete.Success Then
            ' Unreachable from CalculationZV, which has already returned for an unusable concrete
            ' string.
            CalculationZV_VRd = 0
            Return CalculationZV_VRd
        End If

        'Berechnung successive mit Schubbewehrung
        Dim ascs As Double = nCSB / b * 1000
        Dim asls As Double = nSB / b * 1000

        'paramters zur Berechnung
        Dim concreteStrength As Double = Convert.ToDouble(decodedConcrete.Groups("fck").Value)
        Dim fctm As Double = If(concreteStrength > 20.001, 797, 680)
        Dim tauRdc As Double = If(concreteStrength > 20.001, If(hpsp = EInsulatingWidth.HP, 14.488636363636363, 17 / 1.6), If(hpsp = EInsulatingWidth.HP, 12.363636363636363, 9.066666666666666))
        Dim deltaD As Double = If(hpsp = EInsulatingWidth.HP, 110, 150)
        Dim kFaktor As Double = If(hpsp = EInsulatingWidth.HP, 132, 120)
        Dim s As Double = Math.Min(nCSB * 137, b)
        Dim phi As Double = Math.PI / 4 * dsSB ^ 2

        'Zuggurtkraft
        m_Asprov_1M = phi * asls
        Dim z As Double = dsSB / 2
        Dim h_cv As Double = 16000
        Dim tan_alpha As Double = Math.Tan(alpha_SB * Math.PI / 180)
        Dim cos_alpha As Double = Math.Cos(alpha_SB * Math.PI / 180)

        'Iteration VRd (fcEd/FcRd=1)
        Dim x1 As Double = 0
        ' Bisection on a shear value in N. The candidate steps up by x2 while the ratio is below
        ' 1, and x2 halves after each overshoot.
        Dim x2 As Double = 100000

        'Maximale Querkraft aus VRd
        Dim VRdMax1 As Double = (-(41.5 + deltaD / 2 * tan_alpha - 83) ^ 2 + (41.5 + deltaD / 2 * tan_alpha) ^ 2) * (tauRdc * ascs)
        Dim VRdMax2 As Double = 83 * (2 * ascs * fctm * tan_alpha) + ascs * h_cv
        Dim VRdMax As Double = Math.Min(VRdMax1, VRdMax2)

        Do
            ' x1 keeps the last candidate with ratio below 1. Once it passes VRdMax the search
            ' stops and returns VRdMax.
            If ratio < 1 Then
                x1 = x
                x = x1 + x2

                'Check Maximum on VRd
                If x1 > VRdMax Then
                    x = VRdMax
                    Exit Do
                End If

            Else
                ' After an overshoot the next candidate restarts from x1 with half the step, so
                ' the bracket halves.
                x2 = x2 / 2
                x = x1 + x2
            End If

            'Berechnung der notwendigen Tragfähigkeit der Bewehrung
            Dim xm As Double = Math.Min(83, Math.Max(41.5 + deltaD / 2 * tan_alpha - Math.Sqrt((41.5 + deltaD / 2 * tan_alpha) ^ 2 - x / (tauRdc * ascs)), (x - ascs * h_cv) / (2 * ascs * fctm * tan_alpha)))
            Dim ZG As Double = 2 * xm * ascs * fctm
            Dim ZG_cos As Double = ZG / cos_alpha

            Dim s_VRd As Double = Math.Abs(ZG) * Math.Max(41.5, 83 - xm) / deltaD / 1000

            'Verankerung der Schubbewehrung im oberen Flansch
            m_FcEd = (0.25 * ZG) + s_VRd * 1000
            ' FcRd does not depend on x; only FcEd changes between passes.
            m_FcRd = kFaktor * concreteStrength ^ (1 / 4) * s * 1 * (1000 / b) * 0.7

            ' A NaN ratio ends the loop, because comparisons with NaN are false.
            ratio = m_FcEd / m_FcRd

        Loop While Math.Abs(ratio - 1) > 0.00001

        'Iteration Verankerung (As_req/As_prov=1)
        x1 = 0
        x2 = 100000

        ' Reset so the second search again steps up from 0 and finds where Asreq equals Asprov.
        ratio = 0

        Do
            If ratio < 1 Then
                x1 = x3
                x3 = x1 + x2

                'Check Maximum on VRd
                If x1 > VRdMax Then
                    x3 = VRdMax
                    Exit Do
                End If

            Else
                x2 = x2 / 2
                x3 = x1 + x2
            End If


            'Berechnung der positiven arme
            Dim xp As Double = Math.Min(83, Math.Max(41.5 + deltaD / 2 * tan_alpha - Math.Sqrt((41.5 + deltaD / 2 * tan_alpha) ^ 2 - x3 / (tauRdc * ascs)), (x3 - ascs * h_cv) / (2 * ascs * fctm * tan_alpha)))
            Dim ZG As Double = 2 * xp * ascs * fctm
            Dim ZG_cos As Double = ZG / cos_alpha

            'Querkraftaufnehmende Bügel
            m_Asreq_1M = ZG_cos / (500 / 1.15)
            ratio = m_Asreq_1M / m_Asprov_1M

        Loop While Math.Abs(ratio - 1) > 0.00001

        ' The smaller of the anchorage limit and the reinforcement limit, scaled by 1/1000 to
        ' match the kN input.
        CalculationZV_VRd = Math.Min(x, x3) / 1000

    End Function


End Class
