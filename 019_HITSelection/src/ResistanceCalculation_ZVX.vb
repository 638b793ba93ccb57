Imports System.Text.RegularExpressions
Imports HIT.Contract
''' <summary>
''' Checks the shear combination for one connection. The result is left in the properties, and Beta
''' = 9999 marks a case that could not be evaluated.
''' </summary>
Public Class ResistanceCalculation_ZVX
    ''' <summary>
    ''' Resistance factor beta, which  must be less than or equal 1.0
    ''' </summary>
    ''' <value>beta</value>
    ''' <returns>beta</returns>
    ''' <remarks>important property to determine if section is sufficient for the given loads.</remarks>
    Public Property Beta As Double
    ''' <summary>
    ''' Force in the Concrete under loads
    ''' </summary>
    ''' <value>Force in the Concrete under loads</value>
    ''' <returns>Force in the Concrete under loads</returns>
    ''' <remarks>has to be less than FcRd</remarks>
    Public Property FcEd As Double
    ''' <summary>
    ''' Resistance of Concrete
    ''' </summary>
    ''' <value>Resistance of Concrete</value>
    ''' <returns>Resistance of Concrete</returns>
    ''' <remarks>has to be more than FcEd</remarks>
    Public Property FcRd As Double
    ''' <summary>
    ''' Shear Resistance
    ''' </summary>
    ''' <value>Shear Resistance</value>
    ''' <returns>Shear Resistance</returns>
    ''' <remarks>Shear Resistance</remarks>
    Public Property VRd As Double
#Region "This section will contain all values calculated and will be used in protocol! Please define description here!"
    Public Property As_SB_erf As Double
    Public Property As_SB_vorh As Double
#End Region
    Public Sub New()
    End Sub
    ''' <summary>
    ''' KOMBINATION DER BEANSPRUCHUNGEN ZV + X ; X + X = V1 + V2 
    ''' </summary>
    ''' <param name="hpsp"> pass value TADDD_70</param>
    ''' <param name="b">the width smaller of 180m according to the contract manual.</param>
    ''' <param name="nCSB">the selected transverse compression bars. (Befehl Konstruktion / BEW: Querdruckstab)</param>
    ''' <param name="nSB">the selected slanted bars Drucklage. (Befehl Konstruktion / BEW: Schrägstab)</param>
    Public Sub CalculationZVX(min_Concrete As String,
                              slab_Concrete As String,
                              hpsp As EInsulatingWidth,
                              b As Double,
                              nCSB As Integer,
                              nSB As Integer,
                              dsSB As Double,
                              alpha_SB As Double,
                              vEd_kN_m As Double
                              )
        ' Only the two digits after "C" are read as fck, e.g. "C25/30" and "C 25/30" both give 25.
        ' Single-digit or three-digit classes do not match.
        Dim Concrete As Match = Regex.Match(min_Concrete, "C ?(?<fck>\d{2})/?\d{2}")
        Dim slab As Match = Regex.Match(slab_Concrete, "C ?(?<fck>\d{2})/?\d{2}")
        ' Only Beta is set on failure, so FcEd, FcRd, VRd and the areas keep the values of any
        ' earlier call.
        If Not Concrete.Success Or Not slab.Success Then
            ' Concrete class could not be read
            Beta = 9999
            Exit Sub
        End If

        Dim fyd As Double = 500 / 1.15 ' N/mm²
        Dim TanAlpha As Double = Math.Tan(alpha_SB * Math.PI / 180)
        ' Negative bar counts are treated as zero, which sends them into the slanted-bars-only
        ' branch below.
        nCSB = Math.Max(0, nCSB)
        nSB = Math.Max(0, nSB)
        ' Bars per metre for b in mm, e.g. 4 bars on b = 1000 give 4. Here rhoSB comes from nCSB
        ' and rhoSB_erf from nSB.
        Dim rhoSB As Double = nCSB / b * 1000 ' 1/m³
        Dim rhoSB_erf As Double = nSB / b * 1000 ' 1/m³
        ' Betongüte in [N/mm^2]
        Dim fck As Double = Convert.ToDouble(Concrete.Groups("fck").Value)
        Dim fckSchicht As Double = Convert.ToDouble(slab.Groups("fck").Value)

        Dim alpha1 As Double = 1
        ' Any fck above 20 selects the higher table values. The 0.001 margin keeps exactly 20 in
        ' the lower group.
        Dim FcuDiag_16 As Double = If(fck > 20.001, 945, 800)
        Dim KL_Coeff As Double
        'Load/ shear capacity coefficient KL  
        If fck > 20.001 Then
            KL_Coeff = If(hpsp = EInsulatingWidth.HP, 17.2, 12.6)
        Else
            KL_Coeff = If(hpsp = EInsulatingWidth.HP, 14.5, 10.7)
        End If

        Dim wSB As Double = If(hpsp = EInsulatingWidth.HP, 110, 150)
        Dim dsSB_erf As Double = If(hpsp = EInsulatingWidth.HP, 140, 122)
        'Austrittungslänge der Schrägstäbe in der Platte

        Dim wLowerSB As Double = Math.Min(CDbl(nCSB * 137), b)
        'Schubtragfähigkeit der Schrägstäbe in der Platte bezogen auf die VRdS. 
        Dim vrds As Double = 18200
        'ANALAYSIS 
        Dim MEd As Double
        ' This converts the shear from kN/m to N/m. Despite its name, MEd carries that shear
        ' through the formulas below.
        MEd = vEd_kN_m * 1000
        ' With no compression bars rhoSB is zero and would be a divisor in zs2, so only the
        ' slanted bars are checked.
        If nCSB = 0 Then
            ' calculating the shear resistance of the slanted bars only
            Dim As_SB As Double = Math.PI / 4 * (dsSB ^ 2) * fyd / (1000)
            ' As_SB is one bar's force in kN, e.g. ds 8: 50.27 mm² × 434.8 / 1000 = 21.9 kN. With
            ' 4 bars on b = 1000 at 45° this gives VRd = 61.8 kN/m.
            VRd = nSB * As_SB / b * 1000 * Math.Sin(alpha_SB * Math.PI / 180)
            Beta = (vEd_kN_m) / (VRd)
            'Check if solution is valid or available for this case
            If Double.IsNaN(VRd) Or Double.IsInfinity(Beta) Then
                ' nSB = 0 gives VRd = 0 and an infinite Beta, which is replaced by 9999.
                Beta = 9999
                Exit Sub
            End If
        Else
            'QUERKRAFTANTEIL
            Dim zs2 As Double = Math.Min(83, Math.Max((83 + (wSB * TanAlpha)) / 2 - Math.Pow(((83 + (wSB * TanAlpha)) / 2) ^ 2 - (MEd / (KL_Coeff * (rhoSB))), 0.5), (MEd - (rhoSB * vrds)) / (2 * rhoSB * FcuDiag_16 * TanAlpha)))
            Dim Fcsd_2 As Double = 2 * zs2 * rhoSB * FcuDiag_16
            Dim Fcsd_1 As Double = (Math.Abs(Fcsd_2) * Math.Max(41.5, (83 - zs2))) / wSB
            FcEd = (0.25 * Fcsd_2) + Fcsd_1
            ' In VB, 1 / 4 is floating division, so this is the fourth root, e.g. C25 gives 2.236.
            FcRd = ((alpha1 * dsSB_erf * (fckSchicht ^ (1 / 4)) * wLowerSB * (1000 / b)))
            Dim fcsdV As Double = Fcsd_2 / Math.Cos(alpha_SB * Math.PI / 180)
            As_SB_erf = fcsdV / fyd
            ' With nSB = 0 the provided area is zero, so beta2 and Beta become infinite here.
            As_SB_vorh = Math.PI / 4 * (dsSB ^ 2) * rhoSB_erf
            Dim beta2 As Double = As_SB_erf / As_SB_vorh
            Dim beta1 As Double
            beta1 = FcEd / FcRd
            ' The resistance is searched separately and does not enter Beta.
            VRd = CalculationZVX_VRd(min_Concrete, slab_Concrete, hpsp, b, nCSB, nSB, dsSB, alpha_SB)
            Beta = Math.Max(beta1, beta2)
            ' A shear beyond what the compression zone takes gives a NaN root.
            If Double.IsNaN(Beta) Then
                Beta = 9999
            End If

        End If
    End Sub
    ''' <summary>
    ''' Finds the shear at which the concrete ratio and the slanted-bar ratio each reach 1. It
    ''' returns the smaller of the two in kN/m and is only called when nCSB &gt; 0.
    ''' </summary>
    Private Function CalculationZVX_VRd(min_Concrete As String, slab_Concrete As String, hpsp As EInsulatingWidth, b As Double, nCSB As Integer, nSB As Integer, dsSB As Double, alpha_SB As Double) As Double


        Dim Concrete As Match = Regex.Match(min_Concrete, "C ?(?<fck>\d{2})/?\d{2}")
        Dim slab As Match = Regex.Match(slab_Concrete, "C ?(?<fck>\d{2})/?\d{2}")
        If Not Concrete.Success Or Not slab.Success Then
            ' Concrete class could not be read
            Beta = 9999
            Return 0
        End If
        Dim fyd As Double = 500 / 1.15 ' N/mm²
        Dim TanAlpha As Double = Math.Tan(alpha_SB * Math.PI / 180)
        Dim CosAlpha As Double = Math.Cos(alpha_SB * Math.PI / 180)
        Dim rhoSB As Double = nCSB / b * 1000 ' 1/m³
        Dim rhoSB_erf As Double = nSB / b * 1000 ' 1/m³
        ' Betongüte in [N/mm^2]
        Dim fck As Double = Convert.ToDouble(Concrete.Groups("fck").Value)
        Dim fckSchicht As Double = Convert.ToDouble(slab.Groups("fck").Value)

        Dim alpha1 As Double = 1
        Dim FcuDiag_16 As Double = If(fck > 20.001, 945, 800)
        Dim KL_Coeff As Double
        'Load/ shear capacity coefficient KL  
        If fck > 20.001 Then
            KL_Coeff = If(hpsp = EInsulatingWidth.HP, 17.2, 12.6)
        Else
            KL_Coeff = If(hpsp = EInsulatingWidth.HP, 14.5, 10.7)
        End If

        ' These are the same values as wSB in CalculationZVX.
        Dim z_CSB As Double = If(hpsp = EInsulatingWidth.HP, 110, 150)
        Dim dsSB_erf As Double = If(hpsp = EInsulatingWidth.HP, 140, 122)
        Dim wLowerCSB As Double = Math.Min(CDbl(nCSB * 137), b)
        Dim vrds As Double = 18200
        'ANALAYSIS 
        Dim vRd_Prev As Double = 0
        ' The first step is 100 kN/m, expressed in N/m.
        Dim vRd_Step As Double = 100000
        Dim vRd_QS As Double = 0
        Dim Beta_MSB As Double = 0
        'Gurtdruck 
        Dim zs2B As Double = (83 + (z_CSB) * TanAlpha) / 2
        ' The difference of squares reduces to 83 · z_CSB · tan(alpha) · KL · rhoSB. For Elem_80 at
        ' 45° that is 157,036 × rhoSB.
        Dim Fcsd_2B As Double = (Math.Pow(zs2B, 2) - Math.Pow(zs2B - 83, 2)) * KL_Coeff * rhoSB
        'Querkraft 
        Dim vrdcB As Double = (83 * (2 * rhoSB * FcuDiag_16 * TanAlpha)) + (rhoSB * vrds)
        ' Both searches stop at this bound.
        Dim vRd_GD As Double = Math.Min(Fcsd_2B, vrdcB)
        Dim vRd_MSB As Double

        'MNSCHRÄGSTAB DEN WIR SUCHEN WIR ZU BERECHNAN MIT VERSCHIEDEN Werte  
        Do
            ' Step up while the ratio is below 1. After an overshoot, halve the step from the last
            ' value that stayed below 1.
            If Beta_MSB < 1 Then
                ' A step stops at the bound, which is tested like any other value; if it holds,
                ' the search ends there.
                If vRd_QS >= vRd_GD Then Exit Do
                vRd_Prev = vRd_QS
                vRd_QS = Math.Min(vRd_Prev + vRd_Step, vRd_GD)
            Else
                vRd_Step = (vRd_QS - vRd_Prev) / 2
                vRd_QS = vRd_Prev + vRd_Step
            End If
            'QUERKRAFTANTEIL
            Dim zs2 As Double = Math.Min(83, Math.Max((83 + (z_CSB * TanAlpha)) / 2 - Math.Pow(((83 + (z_CSB * TanAlpha)) / 2) ^ 2 - (vRd_QS / (KL_Coeff * (rhoSB))), 0.5), (vRd_QS - (rhoSB * vrds)) / (2 * rhoSB * FcuDiag_16 * TanAlpha)))
            Dim Fcsd_2 As Double = 2 * zs2 * rhoSB * FcuDiag_16
            Dim Fcsd_1 As Double = (Math.Abs(Fcsd_2) * Math.Max(41.5, (83 - zs2))) / z_CSB
            Dim FcEd As Double = (0.25 * Fcsd_2) + Fcsd_1
            Dim FcRd As Double = ((alpha1 * dsSB_erf * (fckSchicht ^ (1 / 4)) * wLowerCSB * (1000 / b)))
            Beta_MSB = FcEd / FcRd
        Loop While Math.Abs(Beta_MSB - 1) > 0.00001
        ' vRd_MSB still has its default 0, so the second search also starts from zero.
        vRd_Prev = 0
        vRd_Step = 100000
        Beta_MSB = 0
        'MNSCHRÄGSTAB DEN WIR SUCHEN WIR ZU BERECHNAN MIT VERSCHIEDEN Werte  
        Do
            If Beta_MSB < 1 Then
                If vRd_MSB >= vRd_GD Then Exit Do
                vRd_Prev = vRd_MSB
                vRd_MSB = Math.Min(vRd_Prev + vRd_Step, vRd_GD)
            Else
                vRd_Step = (vRd_MSB - vRd_Prev) / 2
                vRd_MSB = vRd_Prev + vRd_Step
            End If
            'QUERKRAFTANTEIL
            Dim zs2 As Double = Math.Min(83, Math.Max((83 + (z_CSB * TanAlpha)) / 2 - Math.Pow(((83 + (z_CSB * TanAlpha)) / 2) ^ 2 - (vRd_MSB / (KL_Coeff * (rhoSB))), 0.5), (vRd_MSB - (rhoSB * vrds)) / (2 * rhoSB * FcuDiag_16 * TanAlpha)))
            ' This local VRd hides the property and holds the required slanted-bar area.
            Dim VRd As Double = 2 * zs2 * rhoSB * FcuDiag_16 / CosAlpha / fyd
            Dim F_VRd As Double = (((Math.PI / 4) * (dsSB ^ 2) * rhoSB_erf))
            Beta_MSB = VRd / F_VRd
        Loop While Math.Abs(Beta_MSB - 1) > 0.00001

        ' Converts N/m to kN/m. The smaller result governs.
        CalculationZVX_VRd = Math.Min(vRd_QS, vRd_MSB) / 1000
    End Function
End Class
