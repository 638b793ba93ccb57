' Checks one connection for a bending moment and a shear per metre and exposes the results as
' properties to read after the call. It parses fck from two concrete class strings and picks
' geometry constants from the insulation width. From these it solves a square-root expression for
' Zb, then derives the compression force, the required area and the shear resistance. Beta is the
' larger of the compression ratio and the area ratio.
Imports HIT.Contract
Imports System.Math

Public Class ResistanceCalculation_MVX

    Public Property Beta As Double
    Public Property FcEd As Double
    Public Property FcRd As Double
    Public Property As_TB_erf As Double
    Public Property As_TB_vorh As Double
    Public Property MRd As Double
    Public Property VRd As Double

    Public Sub CalculationMVX(ByVal min_Concrete As String, _
                              ByVal slab_Concrete As String, _
                              ByVal hpsp As EInsulatingWidth, _
                              ByVal b As Double, _
                              ByVal h_cv As Double, _
                              ByVal nTB As Integer, _
                              ByVal dsTB As Double, _
                              ByVal nCSB As Integer, _
                              ByVal mEd_KNm_m As Double, _
                              ByVal vEd_kN_m As Double)

        Dim match As System.Text.RegularExpressions.Match = _
            Text.RegularExpressions.Regex.Match(min_Concrete, "C ?(?<fck>\d{2})/?\d{2}")
        Dim match_Slab As System.Text.RegularExpressions.Match = _
            Text.RegularExpressions.Regex.Match(slab_Concrete, "C ?(?<fck>\d{2})/?\d{2}")

        ' If either string fails to parse, Beta becomes 9999 and every other property keeps its
        ' previous value. This matters when one instance is reused across calls.
        If match.Success = False Or match_Slab.Success = False Then
            Beta = 9999
            Exit Sub
        End If

        Const gammaM As Double = 1.15
        Dim fyd As Double = 500 / gammaM
        Dim b_csb As Double
        Dim b_tb As Double
        nCSB = Math.Max(0, nCSB)
        nTB = Math.Max(0, nTB)
        ' Counts become per-metre densities: nCSB = 4 on b = 1000 gives b_csb = 4. If nCSB is
        ' clamped to 0, b_csb is 0 and the later divisions by it give Infinity or NaN.
        b_csb = nCSB / b * 1000
        b_tb = nTB / b * 1000
        Dim fck As Double = Convert.ToDouble(match.Groups("fck").Value)
        Dim fck_slab As Double = Convert.ToDouble(match_Slab.Groups("fck").Value)
        Dim k2 As Double = 1
        Dim z0 As Double
        ' z0 depends only on the min_Concrete class; the slab class enters only FcRd.
        If fck > 20.001 Then
            z0 = 945
        Else
            z0 = 800
        End If

        Dim t_Hsp As Double
        If hpsp = EInsulatingWidth.HP Then
            t_Hsp = 110
        Else
            t_Hsp = 150
        End If

        Dim h_Hsp As Double
        If hpsp = EInsulatingWidth.HP Then
            h_Hsp = 140
        Else
            h_Hsp = 122
        End If

        ' bc is capped at b: with b = 1000, 4 units give 548, while 8 give 1096, capped to 1000.
        Dim bc As Double = Math.Min(nCSB * 137, b)
        Dim Asx_Tb_min As Double = b_tb * PI / 4 * dsTB ^ 2 / (60 * b_csb)
        Dim As_TB_1Z_Min As Double = 18200

        Dim m_Ed As Double = mEd_KNm_m * 1000000.0
        Dim v_Ed As Double = vEd_kN_m * 1000

        ' Zb = d - sqrt(d^2 - m_Ed/(b_csb*z0)) with d = h_cv - 21, capped at 83. For h_cv = 200,
        ' mEd = 20, b_csb = 4, z0 = 945: d = 179, the root of 32041 - 5291 is 163.6, so Zb = 15.4.
        ' A negative term under the root gives NaN, which Math.Min passes on.
        Dim Zb As Double = Math.Min(83, h_cv - 6 - 15 - (Math.Pow(h_cv - 6 - 15, 2) _
                            - m_Ed / (b_csb * z0)) ^ 0.5)
        ' Continuing the example: 2 * 15.4 * 3780 gives about 116800, and dividing by fyd = 434.8
        ' gives a required area of about 268.6.
        Dim m_tb_0 As Double = 2 * Zb * b_csb * z0

        'FcEd
        FcEd = 0.25 * m_tb_0 + v_Ed
        'FcRd
        FcRd = k2 * h_Hsp * fck_slab ^ 0.25 * bc * (1000 / b)
        'Asreq
        As_TB_erf = m_tb_0 / fyd

        'Asprov_1M
        As_TB_vorh = PI / 4 * dsTB ^ 2 * b_tb
        'VRd
        VRd = Math.Min(b_csb * As_TB_1Z_Min / 1000, m_tb_0 * (83 - Zb) / t_Hsp / 1000)
        'MRd
        MRd = mEd_KNm_m

        ' VRd does not enter Beta. The provided tension area uses the diameter dsTB.
        Dim beta_Tb As Double = As_TB_erf / As_TB_vorh
        Dim beta_Cd As Double = FcEd / FcRd
        Beta = Math.Max(beta_Cd, beta_Tb)
        ' Only NaN is replaced here. FcRd = 0 or As_TB_vorh = 0 with a positive numerator gives an
        ' infinite ratio, and that stays in Beta.
        If Double.IsNaN(Beta) Then
            Beta = 9999
        End If

    End Sub

End Class
