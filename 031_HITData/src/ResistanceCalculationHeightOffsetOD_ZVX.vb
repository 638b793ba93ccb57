' Computes Beta for a shear-only joint with inclined bars at alpha_SB degrees as FcEd over FcRd
' per metre, returning 9999 for unparsable concrete strings. It follows the MVXL shear path
' without moment, additional bars or mue, so the linear estimate always subtracts rho·E_s. FcEd is
' a quarter of the diagonal moment plus the bending moment it causes over h_Tb.
Imports System.Text.RegularExpressions
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement

Public Class ResistanceCalculationHeightOffsetOD_ZVX
    Public Property Beta As Double
    Public Property FcEd As Double
    Public Property FcRd As Double

    Public Sub Calculation(min_Concrete As String, slab_Concrete As String, hpsp As EInsulatingWidth, b As Double, nCSB As Integer, alpha_SB As Double, vEd_kN_m As Double)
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


        Dim n_CSB As Integer = nCSB
        ' Bars per metre with b in mm; 4 bars over 1000 give 4, and the density scales every force
        ' term below.
        Dim rho_SB_CSB As Double = n_CSB / b * 1000
        Dim alpha_SB_rad As Double = alpha_SB * Math.PI / 180
        Dim tan_alpha_SB As Double = Math.Tan(alpha_SB_rad)

        'Beton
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

        Dim h_Tb As Double
        If hpsp = EInsulatingWidth.HP Then
            h_Tb = 110
        Else
            h_Tb = 150
        End If

        Dim h_SP As Double
        If hpsp = EInsulatingWidth.HP Then
            h_SP = 140
        Else
            h_SP = 122
        End If

        Dim z As Double = Math.Min(n_CSB * 137, b)
        Dim E_s As Double = 18200
        Dim vEd As Double = vEd_kN_m * 1000

        'Neuer Versuch für flachen Bereich, v2.2
        Dim v_Ed_x_dx As Double = Math.Min(83, Math.Max((83 + (h_Tb * tan_alpha_SB)) / 2 - (((((83 + (h_Tb * tan_alpha_SB)) / 2) ^ 2) - vEd / (ks * rho_SB_CSB)) ^ 0.5), (vEd - (rho_SB_CSB * E_s)) / (2 * rho_SB_CSB * beta_SB * tan_alpha_SB)))
        Dim v_Ed_MRdDiagonal As Double = 2 * v_Ed_x_dx * rho_SB_CSB * beta_SB 'Moment der aus Bügeln entsteht, negativ
        Dim MEd_Diagonal_flach As Double = (Math.Abs(v_Ed_MRdDiagonal) * (Math.Max(41.5, (83 - v_Ed_x_dx)))) / h_Tb 'MEd_Diagonal ist aufgrund Diagonale Druckstrebe sehr gering

        'Faktor Umlenkung
        Dim FcEd As Double = 0.25 * v_Ed_MRdDiagonal + MEd_Diagonal_flach

        'FcRd
        Dim FcRd As Double = (alpha_cc * h_SP * (fck_slab ^ 0.25) * z) * (1000 / b)

        'Kontrolle
        Dim utilization As Double = FcEd / FcRd
        ' The locals FcEd and FcRd shadow the properties, so these Me-qualified writes are what
        ' store the results.
        Me.Beta = utilization
        Me.FcEd = FcEd
        Me.FcRd = FcRd
    End Sub
End Class
