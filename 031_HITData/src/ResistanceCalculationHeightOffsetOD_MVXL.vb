' Computes Beta for the variant with additional bars nTB and inclined bars at alpha_SB degrees,
' again as FcEd over FcRd per metre, with 9999 for unparsable concrete strings. The moment sets a
' depth x_max and the moment MRdBuegel. The shear then sets a second depth, and the diagonal
' moment and its lever from that depth add to FcEd.
Imports System.Text.RegularExpressions
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement

Public Class ResistanceCalculationHeightOffsetOD_MVXL
    Public Property Beta As Double
    Public Property FcEd As Double
    Public Property FcRd As Double

    Public Sub Calculation(min_Concrete As String, slab_Concrete As String, hpsp As EInsulatingWidth, b As Double, h_cv As Double, nTB As Integer, nCSB As Integer, dsTB As Double, alpha_SB As Double, mEd_KNm_m As Double, vEd_kN_m As Double)
        'Festlegen Input
        'Beton
        Dim Match_min_Beton As Match = Regex.Match(min_Concrete,
                          "C ?(?<fck>\d{2})/?\d{2}")
        Dim Match_slab_Beton As Match = Regex.Match(slab_Concrete,
                          "C ?(?<fck>\d{2})/?\d{2}")

        If Not Match_min_Beton.Success Or Not Match_slab_Beton.Success Then
            Beta = 9999
            Exit Sub
        End If

        'Geom
        Dim n_CSB As Integer = nCSB
        Dim rho_SB_CSB As Double = n_CSB / b * 1000
        Dim n_TB As Integer = nTB
        Dim rho_Tb_CSB As Double = n_TB / b * 1000
        Dim mue As Double
        Dim alpha_SB_rad As Double = alpha_SB * Math.PI / 180
        Dim tan_alpha_SB As Double = Math.Tan(alpha_SB_rad)

        '''''''''''''''''''''''''''Beton
        Dim fck_min As Double = Convert.ToDouble(Match_min_Beton.Groups("fck").Value)
        Dim fck_slab As Double = Convert.ToDouble(Match_slab_Beton.Groups("fck").Value)

        'Bemessung
        Dim alpha_cc As Double = 0.7
        Dim beta_SB As Double

        If fck_min > 20.001 Then
            beta_SB = 945
        Else
            beta_SB = 800
        End If
        Dim ks As Double
        If fck_min > 20.001 Then
            If hpsp = EInsulatingWidth.HP Then
                ks = 17.2
            Else
                ks = 12.6
            End If
        Else
            If hpsp = EInsulatingWidth.HP Then
                ks = 14.5
            Else
                ks = 10.7
            End If
        End If

        Dim h_SP As Double
        Dim h_Tb As Double
        If hpsp = EInsulatingWidth.HP Then
            h_Tb = 110
            h_SP = 140
        Else
            h_Tb = 150
            h_SP = 122
        End If
        Dim z As Double = Math.Min(n_CSB * 137, b)
        ' mue grows linearly with the ratio of the two bar densities and is 1 when nTB is 0; 4 and
        ' 4 bars give about 2.44. It enlarges both inclined-bar terms of the shear depth.
        mue = 1 + rho_Tb_CSB * Math.PI / 4 * 110.25 / (60 * rho_SB_CSB)
        Dim E_s As Double = 18200
        'Momentenübertragung
        Dim mEd As Double = mEd_KNm_m * 1000000
        Dim vEd As Double = vEd_kN_m * 1000

        ' Only the moment root is taken here, with no lower bound from a shear root as in the MVX
        ' check.
        Dim x_max = Math.Min(83, h_cv - 6 - 15 - (((h_cv - 6 - 15) ^ 2 - mEd / (rho_SB_CSB * beta_SB)) ^ 0.5))
        ' Besides entering FcEd, MRdBuegel·(83 - x_max)/h_Tb competes with rho·E_s as the smaller
        ' amount the linear depth estimate subtracts from vEd.
        Dim MRdBuegel As Double = 2 * x_max * rho_SB_CSB * beta_SB

        'Anpassungsschritt---

        Dim v_Ed_x_dx As Double = Math.Min(83, Math.Max((83 + (h_Tb * tan_alpha_SB * mue)) / 2 - (((((83 + (h_Tb * tan_alpha_SB * mue)) / 2) ^ 2) - vEd / (ks * rho_SB_CSB)) ^ 0.5),
                                                   (vEd - (Math.Min(rho_SB_CSB * E_s, MRdBuegel * (83 - x_max) / h_Tb))) / (2 * rho_SB_CSB * beta_SB * tan_alpha_SB * mue)))
        ' The depth feeding this moment is the larger of a quadratic root about (83 +
        ' h_Tb·tan·mue)/2 and a linear estimate, capped at 83. For small shear the linear estimate
        ' is negative, so the root decides. An alpha_SB of 0 zeroes the tangent and makes the
        ' linear term divide by zero.
        Dim v_Ed_MRdDiagonal = 2 * v_Ed_x_dx * rho_SB_CSB * beta_SB 'Moment der aus Druckdiagonale entsteht, negativ
        ' The lever 83 minus depth is held at 41.5 or more and divided by h_Tb, which is 110 for
        ' HP and 150 otherwise.
        Dim MEd_Diagonal As Double = (Math.Abs(v_Ed_MRdDiagonal) * (Math.Max(41.5, (83 - v_Ed_x_dx)))) / h_Tb 'Biegemoment, das aus Druckdiagonale entsteht, negativ

        ''Faktor Umlenkung
        Dim FcEd As Double = 0.25 * Math.Max(MRdBuegel, v_Ed_MRdDiagonal) + MEd_Diagonal

        ''FcRd
        Dim FcRd As Double = (alpha_cc * h_SP * (fck_slab ^ 0.25) * z) * (1000 / b)

        ''Kontrolle
        Dim utilization As Double = FcEd / FcRd
        ' FcEd takes the larger of the two moments, and unlike MVX the shear enters only through
        ' the diagonal moment. The Me-qualified writes are needed because locals shadow the
        ' properties.
        Me.Beta = utilization
        Me.FcEd = FcEd
        Me.FcRd = FcRd
    End Sub
End Class
