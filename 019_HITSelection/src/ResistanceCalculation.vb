' Runs resistance checks for several connection variants and keeps the results as Double fields,
' with a _Minus set for the run made with the negative shear. CalculationDD computes moment and
' shear resistance inline from a concrete class string and copies them into the _Minus fields.
' CalculationZVX, CalculationZDX, CalculationMVX and CalculationMVXL zero their result fields,
' delegate to ResistanceCalculation_ZVX, ResistanceCalculation_MVX or ResistanceCalculation_MVXL,
' and copy the helper's outputs back. The two-sided methods run the negative case first, using the
' magnitude of the negative shear, then the signed positive case, and report the larger of the two
' Beta values. Callers read the results through the properties after a Calculation call.
Imports HIT.Contract
Imports System.Math

Public Class ResistanceCalculation

    Private m_VRd As Double
    Private m_VRd_Minus As Double
    Private m_MRd As Double
    Private m_MRd_Minus As Double
    Private m_Asreq_1M As Double
    Private m_Asreq_1M_Minus As Double
    Private m_FcEd As Double
    Private m_FcEd_Minus As Double
    Private m_FcRd As Double
    Private m_FcRd_Minus As Double
    Private m_Asprov_1M As Double
    Private m_Asprov_1M_Minus As Double
    Private m_Beta As Double

    ''' <summary>
    ''' Unlike the other results, these two are public read-write and no Calculation method zeroes
    ''' them. Only CalculationMVX and CalculationMVXL assign them, so after DD, ZVX or ZDX they hold
    ''' whatever an earlier call left.
    ''' </summary>
    Property AsTreq_1M As Double
    Property AsTprov_1M As Double

    Public ReadOnly Property Beta As Double
        Get
            Return m_Beta
        End Get
    End Property

    Public ReadOnly Property VRd As Double
        Get
            Return m_VRd
        End Get
    End Property

    Public ReadOnly Property VRd_Minus As Double
        Get
            Return m_VRd_Minus
        End Get
    End Property

    Public ReadOnly Property MRd As Double
        Get
            Return m_MRd
        End Get
    End Property

    Public ReadOnly Property MRd_Minus As Double
        Get
            Return m_MRd_Minus
        End Get
    End Property

    Public ReadOnly Property FcEd As Double
        Get
            Return m_FcEd
        End Get
    End Property

    Public ReadOnly Property FcEd_Minus As Double
        Get
            Return m_FcEd_Minus
        End Get
    End Property

    Public ReadOnly Property FcRd As Double
        Get
            Return m_FcRd
        End Get
    End Property

    Public ReadOnly Property FcRd_Minus As Double
        Get
            Return m_FcRd_Minus
        End Get
    End Property

    Public ReadOnly Property Asreq_1M As Double
        Get
            Return m_Asreq_1M
        End Get
    End Property
    Public ReadOnly Property Asreq_1M_Minus As Double
        Get
            Return m_Asreq_1M_Minus
        End Get
    End Property

    Public ReadOnly Property Asprov_1M As Double
        Get
            Return m_Asprov_1M
        End Get
    End Property
    Public ReadOnly Property Asprov_1M_Minus As Double
        Get
            Return m_Asprov_1M_Minus
        End Get
    End Property

    ''' <summary>
    ''' Computes everything inline without a helper. On success Beta stays 0.0; only an unparsable
    ''' concrete string changes it.
    ''' </summary>
    Public Sub CalculationDD(ByVal concrete As String, _
                             ByVal hpsp As EInsulatingWidth, _
                             ByVal b As Double, _
                             ByVal h_cv As Double, _
                             ByVal nTB As Integer, _
                             ByVal nSB As Integer, _
                             ByVal dsTB As Double, _
                             ByVal dsSB As Double, _
                             ByVal alpha_SB As Double)

        ' All thirteen private result fields are zeroed first, so the early exit below leaves no
        ' values from a previous call.
        m_Asreq_1M = 0.0

        m_Asprov_1M = 0.0

        m_MRd = 0.0

        m_VRd = 0.0

        m_FcEd = 0.0

        m_FcRd = 0.0

        m_Beta = 0.0

        m_MRd_Minus = 0.0

        m_VRd_Minus = 0.0

        m_FcEd_Minus = 0.0

        m_FcRd_Minus = 0.0

        m_Asreq_1M_Minus = 0.0

        m_Asprov_1M_Minus = 0.0

        ' The pattern takes the two digits after C, allowing an optional space and an optional
        ' slash. Both "C30/37" and "C 30/37" give fck = 30. Regex.Match throws if concrete is
        ' Nothing.
        Dim match As System.Text.RegularExpressions.Match = _
                    Text.RegularExpressions.Regex.Match(concrete, "C ?(?<fck>\d{2})/?\d{2}")
        If match.Success = False Then
            ' A class string that does not match aborts here with Beta = 9999 and every other
            ' result at 0.0.
            m_Beta = 9999
            Exit Sub
        End If

        Dim b_tb As Double = nTB / b
        Dim b_sb As Double = nSB / b
        Dim fck As Double = Convert.ToDouble(match.Groups("fck").Value)
        Dim fyd_TB As Double = 435
        ' Bar cross-section times 435, divided by 1000. For dsTB = 12: PI/4 * 144 = 113.1, times
        ' 0.435 gives 49.2 per bar.
        Dim Ast_SB As Double = PI / 4 * dsTB ^ 2 * fyd_TB / 1000
        Dim As_SB As Double = PI / 4 * dsSB ^ 2 * fyd_TB / 1000

        Dim Zd As Double = 0.9 * (h_cv - dsTB / 2)
        Dim Nu As Double
        ' fck is a two-digit integer, so only values of 20 and below take 0.552. C30/37 gives 0.54
        ' and C20/25 gives 0.552.
        If fck > 20.001 Then
            Nu = 0.54
        Else
            Nu = 0.552
        End If

        Dim fcd As Double = fck / 1.5

        ' Worked example: nTB = 10, dsTB = 12, h_cv = 200, b = 1000 gives 10 * 49.2 * (200 - 30 -
        ' 12) / 1000 = 77.7. Because every operand is a Double, b = 0 yields Infinity or NaN
        ' rather than an exception.
        m_MRd = nTB * Ast_SB * (h_cv - 30 - dsTB) / b
        m_MRd_Minus = m_MRd

        ' alpha_SB is in degrees and is converted to radians here: 90 gives a sine of 1, and 45
        ' gives 0.707.
        Dim v_SB As Double = nSB * As_SB / b * 1000 * Math.Sin(alpha_SB * PI / 180)
        Dim v_TB As Double = 1 / 3 * Zd * Nu * fcd / 2 / b * 1000
        ' VRd is the smaller of the two values. For h_cv = 200, dsTB = 12, fck = 30, b = 1000: Zd
        ' = 174.6 and v_TB = 174.6 * 0.54 * 20 / 2 / 3 = 314.3.
        m_VRd = Math.Min(v_SB, v_TB)
        m_VRd_Minus = m_VRd

    End Sub

    ''' <summary>
    ''' Single-sided variant: only the non-_Minus results are zeroed and filled. vEd_kN_m is passed
    ''' on without Abs, so its sign reaches the helper unchanged.
    ''' </summary>
    Public Sub CalculationZVX(ByVal min_Concrete As String, _
                              ByVal slab_Concrete As String, _
                              ByVal hpsp As EInsulatingWidth, _
                              ByVal b As Double, _
                              ByVal nSB As Integer, _
                              ByVal nCSB As Integer, _
                              ByVal dsSB As Double, _
                                ByVal alpha_SB As Double, _
                                ByVal vEd_kN_m As Double)
        m_Asreq_1M = 0.0
        'Asprov_1M
        m_Asprov_1M = 0.0
        'MRd
        m_MRd = 0.0
        'VRd
        m_VRd = 0.0
        'FcEd
        m_FcEd = 0.0
        'FcRd
        m_FcRd = 0.0
        'beta
        m_Beta = 0.0
        Dim zvx_res As New ResistanceCalculation_ZVX
        ' The call passes nCSB before nSB, the reverse of this method's parameter order, so keep
        ' that order when editing it.
        zvx_res.CalculationZVX(min_Concrete, slab_Concrete, hpsp, b, nCSB, nSB, dsSB, alpha_SB, vEd_kN_m)

        m_Asreq_1M = zvx_res.As_SB_erf
        m_Asprov_1M = zvx_res.As_SB_vorh
        m_VRd = zvx_res.VRd
        m_FcEd = zvx_res.FcEd
        m_FcRd = zvx_res.FcRd
        m_Beta = zvx_res.Beta
    End Sub

    ''' <summary>
    ''' Uses two separate helper instances, so nothing from the negative run can carry over into the
    ''' positive one.
    ''' </summary>
    Public Sub CalculationZDX(ByVal min_Concrete As String, _
                              ByVal slab_Concrete As String, _
                              ByVal hpsp As EInsulatingWidth, _
                              ByVal b As Double, _
                              ByVal h As Double, _
                              ByVal nSB As Integer, _
                              ByVal nCSB As Integer, _
                              ByVal dsSB As Double, _
                              ByVal alpha_SB As Double, _
                              ByVal vEd_Plus_kN_m As Double, _
                              ByVal vEd_Minus_kN_m As Double)

        m_Asreq_1M = 0.0

        'Asprov_1M
        m_Asprov_1M = 0.0
        'MRd
        m_MRd = 0.0
        'VRd
        m_VRd = 0.0
        'FcEd
        m_FcEd = 0.0
        'FcRd
        m_FcRd = 0.0
        'beta
        m_Beta = 0.0

        m_MRd_Minus = 0.0

        m_VRd_Minus = 0.0

        m_FcEd_Minus = 0.0

        m_FcRd_Minus = 0.0

        m_Asreq_1M_Minus = 0.0

        ' A negative nCSB is clamped to 0 before both helper runs. This changes only the local
        ' copy, because the parameter is ByVal.
        nCSB = Math.Max(nCSB, 0)

        Dim zvx_res As New ResistanceCalculation_ZVX
        ' The negative shear is passed as its magnitude, so -15 and 15 produce the same _Minus
        ' results.
        zvx_res.CalculationZVX(min_Concrete, slab_Concrete, hpsp, b, nCSB, nSB, dsSB, alpha_SB, Math.Abs(vEd_Minus_kN_m))
        m_Asreq_1M_Minus = zvx_res.As_SB_erf
        m_Asprov_1M_Minus = zvx_res.As_SB_vorh
        m_VRd_Minus = zvx_res.VRd
        m_FcEd_Minus = zvx_res.FcEd
        m_FcRd_Minus = zvx_res.FcRd
        Dim VRk_Minus As Double = zvx_res.Beta

        Dim zvx_res_plus As New ResistanceCalculation_ZVX
        zvx_res_plus.CalculationZVX(min_Concrete, slab_Concrete, hpsp, b, nCSB, nSB, dsSB, alpha_SB, vEd_Plus_kN_m)
        m_Asreq_1M = zvx_res_plus.As_SB_erf
        m_Asprov_1M = zvx_res_plus.As_SB_vorh
        m_VRd = zvx_res_plus.VRd
        m_FcEd = zvx_res_plus.FcEd
        m_FcRd = zvx_res_plus.FcRd
        Dim VRk_Plus As Double = zvx_res_plus.Beta

        ' The larger ratio governs: 0.8 on the plus side and 1.1 on the minus side report 1.1.
        m_Beta = Math.Max(VRk_Plus, VRk_Minus)


    End Sub

    ''' <summary>
    ''' One ResistanceCalculation_MVX instance serves both runs, so every minus-side value must be
    ''' copied out before the second call overwrites the helper's properties. The helper expects
    ''' dsTB before nCSB, unlike this method's parameter order.
    ''' </summary>
    Public Sub CalculationMVX(ByVal min_Concrete As String, _
                              ByVal slab_Concrete As String, _
                              ByVal hpsp As EInsulatingWidth, _
                              ByVal b As Double, _
                              ByVal h_cv As Double, _
                              ByVal nTB As Integer, _
                              ByVal nCSB As Integer, _
                              ByVal dsTB As Double, _
                              ByVal mEd_KNm_m As Double, _
                              ByVal vEd_Plus_kN_m As Double, _
                              ByVal vEd_Minus_kN_m As Double)

        m_Asreq_1M = 0.0

        'Asprov_1M
        m_Asprov_1M = 0.0
        'MRd
        m_MRd = 0.0
        'VRd
        m_VRd = 0.0
        'FcEd
        m_FcEd = 0.0
        'FcRd
        m_FcRd = 0.0
        'beta
        m_Beta = 0.0

        m_MRd_Minus = 0.0

        m_VRd_Minus = 0.0

        m_FcEd_Minus = 0.0

        m_FcRd_Minus = 0.0

        m_Asreq_1M_Minus = 0.0

        m_Asprov_1M_Minus = 0.0

        Dim MVX_res As New ResistanceCalculation_MVX
        MVX_res.CalculationMVX(min_Concrete, slab_Concrete, hpsp, b, h_cv, nTB, dsTB, nCSB, mEd_KNm_m, Math.Abs(vEd_Minus_kN_m))
        m_VRd_Minus = MVX_res.VRd
        m_MRd_Minus = MVX_res.MRd
        m_Asreq_1M_Minus = MVX_res.As_TB_erf
        m_FcEd_Minus = MVX_res.FcEd
        m_FcRd_Minus = MVX_res.FcRd
        Dim VRk_Minus As Double = MVX_res.Beta

        ' Second run with the signed positive shear. mEd_KNm_m is the same in both runs, so only
        ' the shear input differs.
        MVX_res.CalculationMVX(min_Concrete, slab_Concrete, hpsp, b, h_cv, nTB, dsTB, nCSB, mEd_KNm_m, vEd_Plus_kN_m)
        AsTreq_1M = MVX_res.As_TB_erf
        AsTprov_1M = MVX_res.As_TB_vorh
        m_MRd = MVX_res.MRd
        m_VRd = MVX_res.VRd
        m_FcEd = MVX_res.FcEd
        m_FcRd = MVX_res.FcRd
        ' m_Asreq_1M and m_Asprov_1M stay 0.0 in this method; the areas go to AsTreq_1M and
        ' AsTprov_1M instead.
        m_Beta = Math.Max(MVX_res.Beta, VRk_Minus)

    End Sub

    ''' <summary>
    ''' Mixes helpers. The negative side uses the plain ResistanceCalculation_MVX check. The
    ''' positive side uses ResistanceCalculation_MVXL, which reports both SB and TB areas.
    ''' </summary>
    Public Sub CalculationMVXL(ByVal min_Concrete As String, _
                      ByVal slab_Concrete As String, _
                      ByVal hpsp As EInsulatingWidth, _
                      ByVal b As Double, _
                      ByVal h_cv As Double, _
                      ByVal nTB As Integer, _
                      ByVal dsTB As Double, _
                      ByVal nCSB As Integer, _
                      ByVal nSB As Integer, _
                      ByVal dsSB As Double, _
                      ByVal alpha_SB As Double, _
                      ByVal mEd_KNm_m As Double, _
                      ByVal vEd_Plus_kN_m As Double, _
                      ByVal vEd_Minus_kN_m As Double)

        m_Asreq_1M = 0.0

        'Asprov_1M
        m_Asprov_1M = 0.0
        'MRd
        m_MRd = 0.0
        'VRd
        m_VRd = 0.0
        'FcEd
        m_FcEd = 0.0
        'FcRd
        m_FcRd = 0.0
        'beta
        m_Beta = 0.0

        m_MRd_Minus = 0.0

        m_VRd_Minus = 0.0

        m_FcEd_Minus = 0.0

        m_FcRd_Minus = 0.0

        m_Asreq_1M_Minus = 0.0

        m_Asprov_1M_Minus = 0.0

        Dim MVX_res_minus_MEd_plus As New ResistanceCalculation_MVX
        MVX_res_minus_MEd_plus.CalculationMVX(min_Concrete, slab_Concrete, hpsp, b, h_cv, nTB, dsTB, nCSB, mEd_KNm_m, Math.Abs(vEd_Minus_kN_m))
        m_VRd_Minus = MVX_res_minus_MEd_plus.VRd
        m_MRd_Minus = MVX_res_minus_MEd_plus.MRd
        m_Asreq_1M_Minus = MVX_res_minus_MEd_plus.As_TB_erf
        m_Asprov_1M_Minus = MVX_res_minus_MEd_plus.As_TB_vorh
        m_FcEd_Minus = MVX_res_minus_MEd_plus.FcEd
        m_FcRd_Minus = MVX_res_minus_MEd_plus.FcRd
        Dim VRk_Minus As Double = MVX_res_minus_MEd_plus.Beta

        Dim MVXL_res_plus_VEd As New ResistanceCalculation_MVXL
        MVXL_res_plus_VEd.CalculationMVXL_plus_VEd(min_Concrete, slab_Concrete, hpsp, b, h_cv, nTB, dsTB, nCSB, nSB, dsSB, alpha_SB, mEd_KNm_m, vEd_Plus_kN_m)
        m_Asreq_1M = MVXL_res_plus_VEd.As_SB_erf
        m_Asprov_1M = MVXL_res_plus_VEd.As_SB_vorh
        AsTreq_1M = MVXL_res_plus_VEd.As_TB_erf
        AsTprov_1M = MVXL_res_plus_VEd.As_TB_vorh
        m_MRd = MVXL_res_plus_VEd.MRd
        ' The plus-side VRd is set to 0 rather than read from the helper. After this method VRd
        ' reads 0.0, while VRd_Minus carries the MVX value.
        m_VRd = 0
        m_FcEd = MVXL_res_plus_VEd.FcEd
        m_FcRd = MVXL_res_plus_VEd.FcRd

        ' The governing Beta is the larger of the positive-side helper's Beta and the
        ' negative-side one.
        Dim VRk_Plus As Double = Math.Max(MVXL_res_plus_VEd.Beta, VRk_Minus)
        m_Beta = VRk_Plus


    End Sub

End Class
