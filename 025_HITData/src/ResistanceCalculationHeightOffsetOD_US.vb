' Computes resistances and a combined utilisation ratio from a concrete grade string, an
' insulation width class, bar counts and diameters, and design loads. CalculationMV works from a
' moment and a shear load, while CalculationZVX forwards to CalculationZV, which hands the shear
' resistance to the search in CalculationZV_VRd whenever nCSB is above zero. Every path writes its
' results into the inherited m_ fields rather than returning them, and GetBetaC1_M and GetBetaC2_V
' supply grade-dependent coefficients. An m_Beta of 9999 marks a grade string that is not a plain
' integer, or a NaN or infinite result caught by the checks.
Imports System.Text
Imports SellaVia

Public Class ResistanceCalculationHeightOffsetOD_US
    Inherits ResistanceCalculationHeightOffsetOD
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub CalculationMV(concrete As String, hpsp As Contract.EInsulatingWidth, b As Double, h_cv As Double, _
                                       nTB As Integer, nCSB As Integer, dsTB As Double, mEd_KNm_m As Double, vEd_kN_m As Double)

        ' All outputs are zeroed first, so an early exit or a skipped ratio leaves 0 rather than
        ' values from a previous call.
        m_MRd = 0
        m_VRd = 0
        m_Asreq_1M = 0
        m_FcEd = 0
        m_FcRd = 0
        m_Asprov_1M = 0
        m_Beta = 0
        nCSB = System.Math.Max(nCSB, 0)
        If Not RegularExpressions.Regex.Match(concrete, "^\s*\d+\s*$").Success Then
            m_Beta = 9999
            Exit Sub
        End If

        ' Bar counts become counts per 1000 units of width b; for example, nCSB = 4 over b = 500
        ' gives eV = 8. With b = 0, m_FcRd becomes 0 times Infinity (NaN), so the final check sets
        ' 9999.
        Dim eV As Double = nCSB / b * 1000
        Dim eM As Double = nTB / b * 1000

        Dim fc As Double = Convert.ToDouble(concrete) * 0.00689476
        Dim betaC1_M = GetBetaC1_M(concrete)
        Dim betaC2_V = GetBetaC2_V(concrete, hpsp)
        Dim TicknessInsulation As Double = If(hpsp = Contract.EInsulatingWidth.HP, 110, 150)
        Dim TicknessMaterial As Double = If(hpsp = Contract.EInsulatingWidth.HP, 128, 112)
        ' bs grows by 137 per bar and is capped at b: with b = 1000, nCSB = 4 gives 548 and nCSB =
        ' 8 gives 1000. Any hpsp other than HP takes the 150 and 112 values above.
        Dim bs = System.Math.Min(nCSB * 137, b)

        Dim Asx As Double = System.Math.PI / 4 * ((dsTB) ^ 2)

        ' The Measurement helpers rescale the moment from kNm to Nmm and the shear from kN to N
        ' before they enter the xu formula.
        Dim MEd_Nmm = Measurement.MeasurementBase(Of Measurement.PointMoment, Measurement.MeasurementUnit(Of Measurement.PointMoment)).Convert(mEd_KNm_m, Measurement.PointMoment.kNm, Measurement.PointMoment.Nmm)
        Dim VEd_N = Measurement.MeasurementBase(Of Measurement.Pointload, Measurement.MeasurementUnit(Of Measurement.Pointload)).Convert(vEd_kN_m, Measurement.Pointload.kN, Measurement.Pointload.N)

        m_Asprov_1M = Asx * eM
        Dim aM As Double = h_cv - dsTB / 2
        ' xu is capped at 83. A negative radicand makes Sqrt return NaN, and System.Math.Max and System.Math.Min
        ' pass NaN on. With nCSB = 0, the terms built on eV also end in NaN. Either way the check
        ' at the end turns the result into 9999.
        Dim xu As Double = System.Math.Min(83, System.Math.Max(aM - 15 - System.Math.Sqrt((aM - 15) ^ 2 - MEd_Nmm / (betaC1_M * eV)), 41.5 - System.Math.Sqrt((41.5) ^ 2 - VEd_N / (betaC2_V * eV))))
        Dim Asmax As Double = 2 * xu * eV * betaC1_M
        Dim Vmax = System.Math.Min((eV * 16), System.Math.Abs(Asmax) * (83 - xu) / TicknessInsulation / 1000)
        m_VRd = Vmax
        m_MRd = Asmax * (h_cv - dsTB / 2 - 15 - xu / 2) / 1000000
        m_Asreq_1M = Asmax / 434.7826086956522

        m_FcEd = 1 / 4 * Asmax + VEd_N '   \ convert to limit angle before the moment comes
        m_FcRd = TicknessMaterial * (fc ^ (1 / 4)) * bs * 1 * (1000 / b) * 0.7

        ' Not binds looser than =, so each test reads Not (x = 0). The ratio is formed only when
        ' all four results are non-zero; otherwise m_Beta stays 0. Since m_Beta is 0 here, Max
        ' keeps FcEd/FcRd unless that ratio is negative.
        If Not m_MRd = 0 And Not m_VRd = 0 And Not m_FcRd = 0 And Not m_Asreq_1M = 0 Then
            m_Beta = System.Math.Max(m_Beta, m_FcEd / m_FcRd) 'zusammengefasster Nachweis

        End If

        'Nur für die Boundary HIT-Write Invalid Chars
        If Double.IsNaN(m_VRd) Or Double.IsNaN(m_MRd) Or Double.IsNaN(m_Asreq_1M) Or Double.IsNaN(m_FcEd) Or Double.IsNaN(m_FcRd) Or Double.IsInfinity(m_Beta) Then
            m_Beta = 9999
        End If

    End Sub 'CalculationMV

    Public Overrides Sub CalculationZVX(concrete As String, hpsp As Contract.EInsulatingWidth, b As Double, h As Double, nSB As Integer, nCSB As Integer, dsSB As Double, alpha_SB As Double, vEd_kN_m As Double)
        CalculationZV(concrete, hpsp, b, h, nSB, nCSB, dsSB, alpha_SB, vEd_kN_m)
    End Sub

    Private Sub CalculationZV(concrete As String, hpsp As Contract.EInsulatingWidth, b As Double, h As Double, nSB As Integer, nCSB As Integer, dsSB As Double, alpha_SB As Double, vEd_kN_m As Double)

        m_Asreq_1M = 0
        m_Asprov_1M = 0
        m_MRd = 0
        m_VRd = 0
        m_FcEd = 0
        m_FcRd = 0
        m_Beta = 0
        nCSB = System.Math.Max(nCSB, 0)
        If Not RegularExpressions.Regex.Match(concrete, "^\s*\d+\s*$").Success Then
            m_Beta = 9999
            Exit Sub
        End If

        Dim eV As Double = nCSB / b * 1000
        Dim eM = nSB / b * 1000

        Dim fc As Double = Convert.ToDouble(concrete) * 0.00689476
        Dim betaC1_M = GetBetaC1_M(concrete)
        Dim betaC2_V = GetBetaC2_V(concrete, hpsp)
        Dim TicknessInsulation As Double = If(hpsp = Contract.EInsulatingWidth.HP, 110, 150)
        Dim TicknessMaterial As Double = If(hpsp = Contract.EInsulatingWidth.HP, 128, 112)

        Dim bs = System.Math.Min(nCSB * 137, b)

        Dim Asx As Double = System.Math.PI / 4 * ((dsSB) ^ 2)


        Dim VEd_N = Measurement.MeasurementBase(Of Measurement.Pointload, Measurement.MeasurementUnit(Of Measurement.Pointload)).Convert(vEd_kN_m, Measurement.Pointload.kN, Measurement.Pointload.N)

        m_Asprov_1M = Asx * eM
        Dim [aS] = dsSB / 2
        Dim TSR As Double = 16000
        Dim tan_alpha As Double = System.Math.Tan(alpha_SB * System.Math.PI / 180)
        Dim cos_alpha As Double = System.Math.Cos(alpha_SB * System.Math.PI / 180)

        ' With no nCSB bars, only the inclined bars count. For example, dsSB = 12, nSB = 4, b =
        ' 1000 and alpha_SB = 45 give A_sb ≈ 113.1 × 435 / 1000 ≈ 49.2, then m_VRd ≈ 4 × 49.2 ×
        ' 0.707 ≈ 139.2, and m_Beta = vEd_kN_m / 139.2. m_Asreq_1M, m_FcEd and m_FcRd stay 0 in
        ' this branch.
        If nCSB = 0 Then
            Dim fy914 As Double = 435
            Dim A_sb As Double = System.Math.PI / 4 * ((dsSB) ^ 2) * fy914 / 1000
            m_VRd = nSB * A_sb / b * 1000 * System.Math.Sin(alpha_SB * System.Math.PI / 180)
            m_Beta = vEd_kN_m / m_VRd
            If Double.IsNaN(m_VRd) Or Double.IsInfinity(m_Beta) Then
                m_Beta = 9999
                Exit Sub
            End If

        Else
            ' AsMax plays the part xu plays in CalculationMV: the larger of a root term and a
            ' linear term in VEd_N, capped at 83, with alpha_SB in degrees.
            Dim AsMax As Double = System.Math.Min(83, System.Math.Max(41.5 + TicknessInsulation / 2 * tan_alpha - System.Math.Sqrt((41.5 + TicknessInsulation / 2 * tan_alpha) ^ 2 - VEd_N / (betaC2_V * eV)), (VEd_N - (eV * TSR)) / (2 * eV * betaC1_M * tan_alpha)))
            Dim As_Max As Double = 2 * AsMax * eV * betaC1_M
            Dim Asd_Sb As Double = As_Max / cos_alpha
            Dim VMax As Double = System.Math.Abs(As_Max) * System.Math.Max(41.5, 83 - AsMax) / TicknessInsulation / 1000
            ' CalculationZV_VRd overwrites m_Asprov_1M, m_FcEd, m_FcRd and m_Asreq_1M while it
            ' searches. It must therefore run before the assignments below, which set those fields
            ' back to values for the actual load.
            m_VRd = CalculationZV_VRd(concrete, hpsp, b, h, nSB, nCSB, dsSB, alpha_SB, vEd_kN_m)
            m_MRd = 0
            m_Asreq_1M = Asd_Sb / 434.7826086956522

            m_FcEd = (1 / 4 * (As_Max)) + (VMax * 1000) '   \ convert to limit angle before the moment comes
            m_FcRd = TicknessMaterial * ((fc) ^ (1 / 4)) * bs * 1 * (1000 / b) * 0.7

            ' m_MRd is always 0 in this branch, so it is left out of the test. The combined ratio
            ' is the larger of Asreq/Asprov and FcEd/FcRd, and nSB = 0 makes the first ratio
            ' infinite, which the check below turns into 9999.
            If Not m_VRd = 0 And Not m_FcRd = 0 And Not m_Asreq_1M = 0 Then
                m_Beta = 0
                m_Beta = System.Math.Max(m_Beta, m_Asreq_1M / m_Asprov_1M) 'zusammengefasster Nachweis
                m_Beta = System.Math.Max(m_Beta, m_FcEd / m_FcRd) 'zusammengefasster Nachweis

            End If

            'Nur für die Boundary HIT-Write Invalid Chars
            If Double.IsNaN(m_VRd) Or Double.IsNaN(m_MRd) Or Double.IsNaN(m_Asreq_1M) Or Double.IsNaN(m_FcEd) Or Double.IsNaN(m_FcRd) Or Double.IsInfinity(m_Beta) Then
                m_Beta = 9999
            End If
        End If
    End Sub

    Private Function CalculationZV_VRd(concrete As String, hpsp As Contract.EInsulatingWidth, b As Double, h As Double, nSB As Integer, nCSB As Integer, dsSB As Double, alpha_SB As Double, vEd_kN_m As Double) As Double
        If Not RegularExpressions.Regex.Match(concrete, "^\s*\d+\s*$").Success Then
            Return 0
        End If

        Dim eV As Double = nCSB / b * 1000
        Dim eM = nSB / b * 1000

        Dim fc As Double = Convert.ToDouble(concrete) * 0.00689476
        Dim betaC1_M = GetBetaC1_M(concrete)
        Dim betaC2_V = GetBetaC2_V(concrete, hpsp)

        Dim TicknessInsulation As Double = If(hpsp = Contract.EInsulatingWidth.HP, 110, 150)
        Dim TicknessMaterial As Double = If(hpsp = Contract.EInsulatingWidth.HP, 128, 112)
        Dim bs = System.Math.Min(nCSB * 137, b)


        Dim Asx As Double = System.Math.PI / 4 * ((dsSB) ^ 2)

        m_Asprov_1M = Asx * eM
        Dim [aS] = dsSB / 2
        Dim TSR As Double = 16000
        Dim tan_alpha As Double = System.Math.Tan(alpha_SB * System.Math.PI / 180)
        Dim cos_alpha As Double = System.Math.Cos(alpha_SB * System.Math.PI / 180)

        ' low and high drive a step-and-halve search on a load in the same units as VEd_N. den
        ' starts at 0 (the Double default), so the first pass steps up, and Vmax2, the smaller of
        ' two closed-form limits, caps the search.
        Dim low As Double = 0
        Dim high As Double = 100000
        Dim den As Double
        Dim VRd As Double

        Dim Vmax0 As Double = (-((41.5 + TicknessInsulation / 2 * tan_alpha - 83) ^ 2) + (41.5 + TicknessInsulation / 2 * tan_alpha) ^ 2) * (betaC2_V * eV)
        Dim Vmax1 = 83 * ((2 * eV) * betaC1_M * tan_alpha) + (eV * TSR)
        Dim Vmax2 As Double = System.Math.Min(Vmax0, Vmax1)

        ' While den is below 1, the last probe becomes low and the next probe adds the full high
        ' step (100000, 200000, and so on), stopping at Vmax2 once low passes it. At den 1 or
        ' more, high halves and the probe restarts from low. Example: if 100000 gives 0.8 and
        ' 200000 gives 1.3, the search tries 150000; if that is still below 1, it revisits 200000
        ' and then 175000, otherwise it tries 125000.
        Do
            If den < 1 Then
                low = VRd
                VRd = low + high

                If low > Vmax2 Then
                    VRd = Vmax2
                    Exit Do
                End If
            Else
                high /= 2
                VRd = low + high
            End If

            Dim xu As Double = System.Math.Min(83, System.Math.Max(41.5 + TicknessInsulation / 2 * tan_alpha - System.Math.Sqrt((41.5 + TicknessInsulation / 2 * tan_alpha) ^ 2 - VRd / (betaC2_V * eV)), ((VRd - (eV * TSR)) / (2 * eV * betaC1_M * tan_alpha))))
            Dim AsMax = 2 * xu * eV * betaC1_M
            Dim FsMax = AsMax / cos_alpha
            Dim VMax As Double = System.Math.Abs(AsMax) * System.Math.Max(41.5, 83 - xu) / TicknessInsulation / 1000

            m_FcEd = (1 / 4 * AsMax) + (VMax * 1000) '   \ convert to limit angle before the moment comes
            m_FcRd = TicknessMaterial * ((fc) ^ (1 / 4)) * bs * 1 * (1000 / b) * 0.7
            den = m_FcEd / m_FcRd

        Loop While System.Math.Abs(den - 1) > 0.00001
        ' The second search repeats the scheme on VRd2 and stops where m_Asreq_1M / m_Asprov_1M
        ' reaches 1, under the same cap Vmax2.
        low = 0
        high = 100000
        den = 0
        Dim VRd2 As Double

        Do
            If den < 1 Then
                low = VRd2
                VRd2 = low + high

                If low > Vmax2 Then
                    VRd2 = Vmax2
                    Exit Do
                End If
            Else
                high /= 2
                VRd2 = low + high
            End If

            Dim xu As Double = System.Math.Min(83, System.Math.Max(41.5 + TicknessInsulation / 2 * tan_alpha - System.Math.Sqrt((41.5 + TicknessInsulation / 2 * tan_alpha) ^ 2 - VRd2 / (betaC2_V * eV)), ((VRd2 - (eV * TSR)) / (2 * eV * betaC1_M * tan_alpha))))
            Dim AsMax = 2 * xu * eV * betaC1_M
            Dim FsMax = AsMax / cos_alpha
            m_Asreq_1M = FsMax / 434.7826086956522
            den = m_Asreq_1M / m_Asprov_1M

        Loop While System.Math.Abs(den - 1) > 0.00001
        ' The lower of the two loads at which a ratio reaches 1 governs. VRd takes the place VEd_N
        ' has in CalculationZV, so dividing by 1000 brings it back to the kN scale of vEd_kN_m.
        Return System.Math.Min(VRd, VRd2) / 1000
    End Function

    ''' <summary>
    ''' Looks the coefficient up by the trimmed grade string. 2900, 3000 and 3500 have their own
    ''' values, and any other digit string, such as 4000 or 03000, falls to 942; the initial 700 is
    ''' always overwritten.
    ''' </summary>
    Private Function GetBetaC1_M(concrete As String) As Double
        Dim betaC1_M As Double = 700

        Select Case (concrete.Trim())
            Case "2900"
                betaC1_M = 700
            Case "3000"
                betaC1_M = 725
            Case "3500"
                betaC1_M = 845
            Case Else
                betaC1_M = 942
        End Select

        Return betaC1_M
    End Function

    ''' <summary>
    ''' Two-level lookup, first by hpsp and then by the trimmed grade, with a fallback for other
    ''' grades in each width class. An hpsp that is neither HP nor SP keeps 12.7.
    ''' </summary>
    Private Function GetBetaC2_V(concrete As String, ByVal hpsp As Contract.EInsulatingWidth) As Double
        Dim betaC2_V As Double = 12.7
        Select Case hpsp
            Case Contract.EInsulatingWidth.HP
                Select Case concrete.Trim
                    Case "2900"
                        betaC2_V = 12.7
                    Case "3000"
                        betaC2_V = 13.2
                    Case "3500"
                        betaC2_V = 15.4
                    Case Else
                        betaC2_V = 17.1
                End Select

            Case Contract.EInsulatingWidth.SP
                Select Case concrete.Trim
                    Case "2900"
                        betaC2_V = 9.3
                    Case "3000"
                        betaC2_V = 9.7
                    Case "3500"
                        betaC2_V = 11.3
                    Case Else
                        betaC2_V = 12.5
                End Select

        End Select
        Return betaC2_V
    End Function

End Class
