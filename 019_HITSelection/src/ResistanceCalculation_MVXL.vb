Imports System.Text.RegularExpressions
Imports HIT.Contract

''' <summary>
''' Checks bending combined with shear. Beta = 9999 marks unreadable concrete classes.
''' </summary>
Public Class ResistanceCalculation_MVXL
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


#Region "This section will contain all values calculated and will be used in protocol! Please define description here!"

    Public Property As_SB_erf As Double
    Public Property As_TB_erf As Double
    Public Property As_TB_vorh As Double
    Public Property As_SB_vorh As Double
    Public Property MRd As Double
#End Region
    Public Sub New()
    End Sub

    ''' <summary>
    ''' KOMBINATION DER BEANSPRUCHUNGEN MV XL + X ; X + X = V1 + V2
    ''' </summary>
    ''' <param name="hpsp"> pass value TADDD70</param>
    ''' <param name="b">the width smaller of 180m according to the contract manual.</param>
    ''' <param name="nTB">the selected longitudinal bars (Befehl Konstruktion / BEW: Zugstab)</param>
    ''' <param name="nCSB">the selected transverse compression bars. (Befehl Konstruktion / BEW: Querdruckstab)</param>
    ''' <param name="nSB">the selected slanted bars Drucklage. (Befehl Konstruktion / BEW: Schrägstab)</param>
    Public Sub CalculationMVXL_plus_VEd(
                         min_Concrete As String,
                         slab_Concrete As String,
                         hpsp As EInsulatingWidth,
                         b As Double,
                         h_cv As Double,
                         nTB As Integer,
                         dsTB As Double,
                         nCSB As Integer,
                         nSB As Integer,
                         dsSB As Double,
                         alpha_SB As Double,
                         mEd_KNm_m As Double,
                         vEd_Plus_kN_m As Double
                         )

        Dim Concrete As Match = Regex.Match(min_Concrete, "C ?(?<fck>\d{2})/?\d{2}")
        Dim slab As Match = Regex.Match(slab_Concrete, "C ?(?<fck>\d{2})/?\d{2}")
        If Not Concrete.Success Or Not slab.Success Then
            ' Concrete class could not be read
            Beta = 9999
            Exit Sub
        End If
        Dim fyd As Double = 500 / 1.15 ' N/mm²
        Dim TanAlpha As Double = Math.Tan(alpha_SB * Math.PI / 180)
        ' Without transverse compression bars the section carries nothing; rhoCSB must not be zero below.
        nCSB = Math.Max(0, nCSB)
        nSB = Math.Max(0, nSB)
        nTB = Math.Max(0, nTB)
        If nCSB = 0 Then
            Beta = Double.PositiveInfinity
            Exit Sub
        End If
        ' rhoCSB comes from nCSB and rhoSB from nSB.
        Dim rhoCSB As Double = nCSB / b * 1000 '1/m³
        Dim rhoTB As Double = nTB / b * 1000 ' 1/m³
        Dim rhoSB As Double = nSB / b * 1000 '1/m³ 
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

        Dim z_CSB As Double = If(hpsp = EInsulatingWidth.HP, 110, 150)
        Dim dsSB_erf As Double = If(hpsp = EInsulatingWidth.HP, 140, 122)
        'Austrittungslänge der Schrägstäbe in der Platte
        Dim wLowerSB As Double = Math.Min(CDbl(nCSB * 137), b)
        'Ausbreitung des Längsbewehrung
        Dim aSL As Double = 1 + (rhoTB * Math.PI / 4 * dsTB ^ 2 / (60 * rhoCSB))
        'Schubtragfähigkeit der Schrägstäbe in der Platte bezogen auf die VrdS.
        Dim vRds As Double = 18200
        'ANALAYSIS 
        ' Bemessungsmoment und Querkraft aus der Profilberechnungaufstellen 
        Dim MEd As Double
        Dim VEdZV As Double
        ' Converts kNm/m to Nmm/m and kN/m to N/m.
        MEd = mEd_KNm_m * 1000000
        VEdZV = vEd_Plus_kN_m * 1000
        ' With h' = h_cv − 21, d1 solves 2·d1·rhoCSB·FcuDiag_16·(h' − d1/2) = MEd, i.e. the
        ' compression force times its lever arm equals the moment.
        If (h_cv - 6 - 15) ^ 2 - MEd / (rhoCSB * FcuDiag_16) < 0 Then
            Beta = Double.PositiveInfinity
            Exit Sub
        End If
        Dim d1 = Math.Min(83, h_cv - 6 - 15 - ((h_cv - 6 - 15) ^ 2 - MEd / (rhoCSB * FcuDiag_16)) ^ 0.5)
        Dim FcCSD_MEd = 2 * d1 * rhoCSB * FcuDiag_16
        'QUERKRAFTANTEIL
        Dim zs2 As Double = Math.Min(83, Math.Max((83 + (z_CSB * TanAlpha * aSL)) / 2 - Math.Pow((((83 + (z_CSB * TanAlpha * aSL)) / 2) ^ 2) - (VEdZV / (KL_Coeff * (rhoCSB))), 0.5), (VEdZV - Math.Min(rhoCSB * vRds, FcCSD_MEd * (83 - d1) / z_CSB)) / (2 * rhoCSB * FcuDiag_16 * TanAlpha * aSL)))
        Dim Fcsd_2 = 2 * zs2 * rhoCSB * FcuDiag_16
        ' Fcsd_1 below uses the unscaled Fcsd_2.
        Dim FcsD_vEd = aSL * Fcsd_2
        Dim FcsD_gesamt As Double
        Dim Fcsd_1 As Double

        Dim VrD_alpha = FcsD_vEd / Math.Cos(alpha_SB * Math.PI / 180)

        As_SB_erf = VrD_alpha / fyd
        Dim beta_SB As Double
        As_SB_vorh = Math.PI / 4 * (dsSB ^ 2) * rhoSB
        Fcsd_1 = (Math.Abs(Fcsd_2) * Math.Max(41.5, (83 - zs2))) / z_CSB
        ' The larger of the moment and shear compression forces is used.
        FcEd = 0.25 * Math.Max(FcCSD_MEd, Fcsd_2) + Fcsd_1
        FcRd = ((alpha1 * dsSB_erf * (fckSchicht ^ (1 / 4)) * wLowerSB * (1000 / b)))
        ' This equals FcCSD_MEd − FcsD_vEd. When negative, beta_TB is negative and drops out of
        ' the maximum.
        FcsD_gesamt = -(-FcCSD_MEd + (FcsD_vEd))
        As_TB_erf = FcsD_gesamt / fyd
        As_TB_vorh = Math.PI / 4 * (dsTB ^ 2) * rhoTB
        MRd = mEd_KNm_m

        Dim beta_MEd, beta_TB As Double
        beta_SB = As_SB_erf / As_SB_vorh
        beta_TB = As_TB_erf / As_TB_vorh
        beta_MEd = FcEd / FcRd

        ' Whichever of concrete, slanted bars or tension bars is most utilised governs.
        Beta = Math.Max(beta_MEd, Math.Max(beta_SB, beta_TB))

    End Sub
End Class
