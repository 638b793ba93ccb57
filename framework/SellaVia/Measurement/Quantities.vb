Namespace Measurement

    ' The kinds of quantity and their units. Factors give base units per unit; the base unit
    ' (the first of factor 1) is the unit of ValueSI, Create(value) and ToString().
    ' 1 in = 25.4 mm, 1 ft = 0.3048 m, 1 yd = 0.9144 m, 1 lbf = 4.4482216152605 N, 1 kip = 1000 lbf.

    Friend Module UnitFactors
        Friend Const Inch As Double = 0.0254
        Friend Const Foot As Double = 0.3048
        Friend Const Yard As Double = 0.9144
        Friend Const Lbf As Double = 0.0044482216152605 ' in kN
        Friend Const Kip As Double = 1000 * Lbf
        Friend Const RadPerDeg As Double = System.Math.PI / 180
    End Module

    ''' <summary>Length; base unit m.</summary>
    <Serializable>
    Public Class Linear
        Inherits MeasurementBase(Of Linear, MeasurementUnit(Of Linear))
        Public Shared ReadOnly mm As New MeasurementUnit(Of Linear)("mm", "mm", 0.001)
        Public Shared ReadOnly cm As New MeasurementUnit(Of Linear)("cm", "cm", 0.01)
        Public Shared ReadOnly m As New MeasurementUnit(Of Linear)("m", "m", 1)
        Public Shared ReadOnly Inch As New MeasurementUnit(Of Linear)("inch", "Inch", UnitFactors.Inch)
        Public Shared ReadOnly Feet As New MeasurementUnit(Of Linear)("ft", "Feet", Foot)
        Public Shared ReadOnly Yard As New MeasurementUnit(Of Linear)("yd", "Yard", UnitFactors.Yard)
    End Class

    ''' <summary>Area; base unit mm².</summary>
    <Serializable>
    Public Class Surface
        Inherits MeasurementBase(Of Surface, MeasurementUnit(Of Surface))
        Public Shared ReadOnly mm2 As New MeasurementUnit(Of Surface)("mm²", "mm2", 1)
    End Class

    ''' <summary>Angle; base unit degree.</summary>
    <Serializable>
    Public Class Degree
        Inherits MeasurementBase(Of Degree, MeasurementUnit(Of Degree))
        Public Shared ReadOnly DEG As New MeasurementUnit(Of Degree)("°", "DEG", 1)
    End Class

    ''' <summary>Force; base unit kN.</summary>
    <Serializable>
    Public Class Pointload
        Inherits MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload))
        Public Shared ReadOnly N As New MeasurementUnit(Of Pointload)("N", "N", 0.001)
        Public Shared ReadOnly kN As New MeasurementUnit(Of Pointload)("kN", "kN", 1)
        Public Shared ReadOnly MN As New MeasurementUnit(Of Pointload)("MN", "MN", 1000)
        Public Shared ReadOnly kip As New MeasurementUnit(Of Pointload)("kip", "kip", UnitFactors.Kip)
        Public Shared ReadOnly lbf As New MeasurementUnit(Of Pointload)("lbf", "lbf", UnitFactors.Lbf)
    End Class

    ''' <summary>
    ''' Moment; base unit kNm. kNmm and lbfft are the moments the line-moment units give per
    ''' length (a point-moment unit is found by the line-moment symbol before its "/").
    ''' </summary>
    <Serializable>
    Public Class PointMoment
        Inherits MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment))
        Public Shared ReadOnly kNm As New MeasurementUnit(Of PointMoment)("kNm", "kNm", 1)
        Public Shared ReadOnly Nmm As New MeasurementUnit(Of PointMoment)("Nmm", "Nmm", 0.000001)
        Public Shared ReadOnly kNmm As New MeasurementUnit(Of PointMoment)("kNmm", "kNmm", 0.001)
        Public Shared ReadOnly lbfft As New MeasurementUnit(Of PointMoment)("lbf ft", "lbfft", Lbf * Foot)
    End Class

    ''' <summary>Force per length; base unit kN/m.</summary>
    <Serializable>
    Public Class Lineload
        Inherits MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload))
        Public Shared ReadOnly kN_m As New MeasurementUnit(Of Lineload)("kN/m", "kN_m", 1)
        Public Shared ReadOnly N_mm As New MeasurementUnit(Of Lineload)("N/mm", "N_mm", 1)
        Public Shared ReadOnly N_cm As New MeasurementUnit(Of Lineload)("N/cm", "N_cm", 0.1)
        Public Shared ReadOnly kN_cm As New MeasurementUnit(Of Lineload)("kN/cm", "kN_cm", 100)
        Public Shared ReadOnly MN_m As New MeasurementUnit(Of Lineload)("MN/m", "MN_m", 1000)
        Public Shared ReadOnly lbf_inch As New MeasurementUnit(Of Lineload)("lbf/inch", "lbf_inch", Lbf / UnitFactors.Inch)
        Public Shared ReadOnly lbf_ft As New MeasurementUnit(Of Lineload)("lbf/ft", "lbf_ft", Lbf / Foot)
        Public Shared ReadOnly kip_ft As New MeasurementUnit(Of Lineload)("kip/ft", "kip_ft", Kip / Foot)
    End Class

    ''' <summary>Moment per length; base unit kNm/m.</summary>
    <Serializable>
    Public Class LineMoment
        Inherits MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment))
        Public Shared ReadOnly kNm_m As New MeasurementUnit(Of LineMoment)("kNm/m", "kNm_m", 1)
        Public Shared ReadOnly Nmm_mm As New MeasurementUnit(Of LineMoment)("Nmm/mm", "Nmm_mm", 0.001)
        Public Shared ReadOnly kNmm_mm As New MeasurementUnit(Of LineMoment)("kNmm/mm", "kNmm_mm", 1)
        Public Shared ReadOnly lbfft_ft As New MeasurementUnit(Of LineMoment)("lbf ft/ft", "lbfft_ft", Lbf)
    End Class

    ''' <summary>Force per area (also stress and modulus); base unit kN/m².</summary>
    <Serializable>
    Public Class Distributedload
        Inherits MeasurementBase(Of Distributedload, MeasurementUnit(Of Distributedload))
        Public Shared ReadOnly kN_m2 As New MeasurementUnit(Of Distributedload)("kN/m²", "kN_m2", 1)
        Public Shared ReadOnly MN_m2 As New MeasurementUnit(Of Distributedload)("MN/m²", "MN_m2", 1000)
        Public Shared ReadOnly ksi As New MeasurementUnit(Of Distributedload)("ksi", "ksi", Kip / (UnitFactors.Inch * UnitFactors.Inch))
        Public Shared ReadOnly psf As New MeasurementUnit(Of Distributedload)("psf", "psf", Lbf / (Foot * Foot))
    End Class

    ''' <summary>Spring stiffness per length; base unit kN/m/m.</summary>
    <Serializable>
    Public Class SpringStiffness
        Inherits MeasurementBase(Of SpringStiffness, MeasurementUnit(Of SpringStiffness))
        Public Shared ReadOnly kN_m_m As New MeasurementUnit(Of SpringStiffness)("kN/m/m", "kN_m_m", 1)
        Public Shared ReadOnly kip_ft_ft As New MeasurementUnit(Of SpringStiffness)("kip/ft/ft", "kip_ft_ft", Kip / (Foot * Foot))
    End Class

    ''' <summary>Torsional stiffness per length; base unit kNm/rad/m.</summary>
    <Serializable>
    Public Class TorsionalStiffness
        Inherits MeasurementBase(Of TorsionalStiffness, MeasurementUnit(Of TorsionalStiffness))
        Public Shared ReadOnly kNm_rad_m As New MeasurementUnit(Of TorsionalStiffness)("kNm/rad/m", "kNm_rad_m", 1)
        Public Shared ReadOnly kipft_deg_ft As New MeasurementUnit(Of TorsionalStiffness)("kip ft/deg/ft", "kipft_deg_ft", Kip * Foot / RadPerDeg / Foot)
    End Class

    ' Second moment of area, mass and volume: kinds a unit can be parsed into (HIT.PlugIn
    ' MeasurementExtensions dispatches on them); no caller names a unit of them.

    <Serializable>
    Public Class Inertia
        Inherits MeasurementBase(Of Inertia, MeasurementUnit(Of Inertia))
    End Class

    <Serializable>
    Public Class Mass
        Inherits MeasurementBase(Of Mass, MeasurementUnit(Of Mass))
    End Class

    <Serializable>
    Public Class Volume
        Inherits MeasurementBase(Of Volume, MeasurementUnit(Of Volume))
    End Class

End Namespace
