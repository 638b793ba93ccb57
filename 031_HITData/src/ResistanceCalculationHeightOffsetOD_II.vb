' Gives one entry point to the three height-offset utilization checks. Each Beta function passes
' its arguments unchanged to the matching calculator's Calculation and then reads back that
' calculator's Beta. The calculators are created once per instance and reused, so concurrent calls
' on one instance share the same objects.
Imports System.Runtime.CompilerServices
Imports SellaVia.Math
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Data.Contracts
Imports HIT.Project

Public Class ResistanceCalculationHeightOffsetOD_II
    ''' <summary>
    ''' The fields are private, so only Beta comes back to callers. A run's FcEd and FcRd cannot be
    ''' read through this class. Beta is 9999 when a concrete string does not parse.
    ''' </summary>
    Private m_mvxl As New ResistanceCalculationHeightOffsetOD_MVXL()
    Private m_mvx As New ResistanceCalculationHeightOffsetOD_MVX()
    Private m_zvx As New ResistanceCalculationHeightOffsetOD_ZVX()
    Public Function BetaMVX(min_Concrete As String, slab_Concrete As String, hpsp As EInsulatingWidth, b As Double, h_cv As Double, nCSB As Integer, dsTB As Double, mEd_KNm_m As Double, vEd_kN_m As Double) As Double
        m_mvx.Calculation(min_Concrete, slab_Concrete, hpsp, b, h_cv, nCSB, dsTB, mEd_KNm_m, vEd_kN_m)
        Return m_mvx.Beta
    End Function
    Public Function BetaMVXL(min_Concrete As String, slab_Concrete As String, hpsp As EInsulatingWidth, b As Double, h_cv As Double, nTB As Integer, nCSB As Integer, dsTB As Double, alpha_SB As Double, mEd_KNm_m As Double, vEd_kN_m As Double) As Double
        m_mvxl.Calculation(min_Concrete, slab_Concrete, hpsp, b, h_cv, nTB, nCSB, dsTB, alpha_SB, mEd_KNm_m, vEd_kN_m)
        Return m_mvxl.Beta
    End Function
    Public Function BetaZVX(min_Concrete As String, slab_Concrete As String, hpsp As EInsulatingWidth, b As Double, nCSB As Integer, alpha_SB As Double, vEd_kN_m As Double) As Double
        m_zvx.Calculation(min_Concrete, slab_Concrete, hpsp, b, nCSB, alpha_SB, vEd_kN_m)
        Return m_zvx.Beta
    End Function
End Class
