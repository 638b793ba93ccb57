' Computes the utilization Beta of a height-offset joint as a design compression force FcEd over a
' resistance FcRd, both per metre of width, and keeps both forces on the instance. Strengths come
' from the concrete class strings. The internal forces fix a compression depth x, which in turn
' fixes FcEd.
Imports System.Text.RegularExpressions
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement

Public Class ResistanceCalculationHeightOffsetOD_MVX
    Public Property Beta As Double
    Public Property FcEd As Double
    Public Property FcRd As Double

    Public Sub Calculation(min_Concrete As String, slab_Concrete As String, hpsp As EInsulatingWidth, b As Double, h_cv As Double, nCSB As Integer, dsTB As Double, mEd_KNm_m As Double, vEd_kN_m As Double)
        'Festlegen Input
        'Beton
        Dim Match_min_Beton As Match = Regex.Match(min_Concrete,
                          "C ?(?<fck>\d{2})/?\d{2}")
        Dim Match_slab_Beton As Match = Regex.Match(slab_Concrete,
                          "C ?(?<fck>\d{2})/?\d{2}")

        ' A string without a two-digit C class such as "C25/30" or "C 25/30" ends the run with
        ' Beta 9999, and FcEd and FcRd keep any earlier values.
        If Not Match_min_Beton.Success Or Not Match_slab_Beton.Success Then
            Beta = 9999
            Exit Sub
        End If

        'Geom
        Dim n_CSB As Integer = nCSB
        ' Bars per metre for b in mm: 4 bars over b = 1000 give 4.
        Dim rho_SB_CSB As Double = n_CSB / b * 1000

        'Beton
        Dim fck_min As Double = Convert.ToDouble(Match_min_Beton.Groups("fck").Value)
        Dim fck_slab As Double = Convert.ToDouble(Match_slab_Beton.Groups("fck").Value)

        'Bemessung
        Dim alpha_cc As Double = 0.7
        Dim beta_SB As Double

        ' fck is a two-digit integer, so classes up to C20 take the lower values and C21 upward
        ' the higher ones.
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
        If hpsp = EInsulatingWidth.HP Then
            h_SP = 140
        Else
            h_SP = 122
        End If

        ' Width is 137 per bar, capped at b: for b = 1000, 4 bars give 548 and 8 bars give 1000.
        Dim z As Double = Math.Min(n_CSB * 137, b)

        Dim mEd As Double = mEd_KNm_m * 1000000
        Dim vEd As Double = vEd_kN_m * 1000

        'A Moment
        Dim x As Double = Math.Min(83, Math.Max((h_cv - 6 - 15 - (((h_cv - 6 - 15) ^ 2 - mEd / (beta_SB * rho_SB_CSB)) ^ 0.5)), 41.5 - ((41.5 ^ 2 - vEd / (ks * rho_SB_CSB)) ^ 0.5)))
        Dim MRd As Double = 2 * x * rho_SB_CSB * beta_SB

        'Faktor Umlenkung
        Dim FcEd As Double = 0.25 * MRd + vEd

        'FcRd
        Dim FcRd As Double = (alpha_cc * h_SP * (fck_slab ^ 0.25) * z) * (1000 / b)

        'Kontrolle
        Dim utilization As Double = FcEd / FcRd
        ' The locals FcEd and FcRd shadow the properties, so only these Me-qualified writes
        ' publish the results.
        Me.Beta = utilization
        Me.FcEd = FcEd
        Me.FcRd = FcRd
    End Sub
End Class
