' Turns static forces and a pair of resistances into utilisation ratios. GetMoments and
' GetShearForces read the minimum and maximum moment or shear from line or point force objects,
' and CreateMinMax orders each pair so that Min is never above Max. GetLoadUtilization divides a
' signed, factored load by the resistance for its direction. SetUtilM and SetUtilV chain these
' steps and write the larger of the two end utilisations back into the resistance object.
Imports FentaVan.Extensions
Imports SellaVia

Public Module UtilizationHelper

    Structure MinMax(Of T)
        Dim Min As T
        Dim Max As T
    End Structure

    Structure UtilAllow
        Dim Util As Double
        Dim Allow As Double
    End Structure

    ''' <summary>
    ''' Both ends of the load range are checked against the same allowance pair, so a range spanning
    ''' zero uses the negative allowance for Min and the positive one for Max.
    ''' </summary>
    Friend Function GetMinMaxUtilization(load As MinMax(Of Double), allow As MinMax(Of Double), Optional loadFactor As Double = 1) As MinMax(Of UtilAllow)

        Return New MinMax(Of UtilAllow) With {
                .Min = GetLoadUtilization(load.Min, allow.Min, allow.Max, loadFactor),
                .Max = GetLoadUtilization(load.Max, allow.Min, allow.Max, loadFactor)
                                            }

    End Function

    Public Function GetMoments(staticForces As Contract.IStaticForces) As MinMax(Of Double)

        ' check if forces are available
        If (staticForces Is Nothing) Then Throw New ArgumentNullException(NameOf(staticForces))

        Dim result As MinMax(Of Double)

        ' Line forces are read in kNm/m and point forces in kNm. Any other IStaticForces type
        ' leaves result at its default, with Min and Max both 0.
        If (TypeOf staticForces Is Contract.IHit2StaticForcesLine) Then
            With DirectCast(staticForces, Contract.IHit2StaticForcesLine)
                result = CreateMinMax(.minM.Value(Measurement.LineMoment.kNm_m), .maxM.Value(Measurement.LineMoment.kNm_m))
            End With
        ElseIf (TypeOf staticForces Is Contract.IHit2StaticForcesPoint) Then
            With DirectCast(staticForces, Contract.IHit2StaticForcesPoint)
                result = CreateMinMax(.minM.Value(Measurement.PointMoment.kNm), .maxM.Value(Measurement.PointMoment.kNm))
            End With
        End If

        Return result

    End Function

    Public Function GetShearForces(staticForces As Contract.IStaticForces) As MinMax(Of Double)

        ' check if forces are available
        If (staticForces Is Nothing) Then Throw New ArgumentNullException(NameOf(staticForces))

        Dim result As MinMax(Of Double)

        ' Same dispatch as GetMoments, reading shear in kN/m for line forces or kN for point
        ' forces.
        If (TypeOf staticForces Is Contract.IHit2StaticForcesLine) Then
            With DirectCast(staticForces, Contract.IHit2StaticForcesLine)
                result = CreateMinMax(.minV.Value(Measurement.Lineload.kN_m), .maxV.Value(Measurement.Lineload.kN_m))
            End With
        ElseIf (TypeOf staticForces Is Contract.IHit2StaticForcesPoint) Then
            With DirectCast(staticForces, Contract.IHit2StaticForcesPoint)
                result = CreateMinMax(.minV.Value(Measurement.Pointload.kN), .maxV.Value(Measurement.Pointload.kN))
            End With
        End If

        Return result

    End Function

    Public Sub SetUtilM(resistance As Contract.IHitResistance, staticForces As Contract.IStaticForces, Optional loadFactor As Double = 1.0)

        resistance.ThrowIfNull(NameOf(resistance))
        staticForces.ThrowIfNull(NameOf(staticForces))

        Dim allow = CreateMinMax(resistance.M1, resistance.M2)
        Dim load = GetMoments(staticForces)

        Dim util = GetMinMaxUtilization(load, allow, loadFactor)
        ' A zero resistance in the loaded direction yields Double.MaxValue from
        ' GetLoadUtilization, which then wins this Max.
        resistance.UtilM = System.Math.Max(util.Min.Util, util.Max.Util)

    End Sub

    Public Sub SetUtilV(resistance As Contract.IHitResistance, staticForces As Contract.IStaticForces, Optional loadFactor As Double = 1.0)

        resistance.ThrowIfNull(NameOf(resistance))
        staticForces.ThrowIfNull(NameOf(staticForces))

        Dim allow = CreateMinMax(resistance.V1, resistance.V2)
        Dim load = GetShearForces(staticForces)

        Dim util = GetMinMaxUtilization(load, allow, loadFactor)
        resistance.UtilV = System.Math.Max(util.Min.Util, util.Max.Util)

    End Sub

    Public Function CreateMinMax(Of T As IComparable(Of T))(min As T, max As T) As MinMax(Of T)

        ' IIf evaluates both branches and returns Object, which is converted back to T. For
        ' example, (5, -3) gives Min -3 and Max 5, and equal values fill both fields with the same
        ' value.
        Return New MinMax(Of T) With {
                .Min = IIf(min.CompareTo(max) < 0, min, max),
                .Max = IIf(max.CompareTo(min) > 0, max, min)
                                     }
    End Function

    Friend Function GetLoadUtilization(load As Double, min As Double, max As Double, Optional loadFactor As Double = 1.0) As UtilAllow

        ' These starting values are what a non-zero load returns when the resistance for its
        ' direction is 0.
        Dim result As New UtilAllow With {.Util = Double.MaxValue, .Allow = 0}

        Select Case load
            Case Is > 0
                ' load is within + direction. if maximum allowance is not 0 then we can calculate an allowance
                If max <> 0 Then
                    ' final result must be rounded because we will compare later the tolerance 0.999 < utilization < 1.001
                    result.Util = System.Math.Round(System.Math.Abs(load * loadFactor / max), 4)
                    result.Allow = max
                End If

            Case Is < 0
                ' load is within - direction. if minimum allowance is not 0 then we can calculate an allowance
                If min <> 0 Then
                    ' Example: load = -20, min = -40, max = 60 and loadFactor = 1.5 give |-30 /
                    ' -40| = 0.75 with Allow = -40. Abs keeps Util positive whatever the sign of
                    ' min.
                    result.Util = System.Math.Round(System.Math.Abs(load * loadFactor / min), 4)
                    result.Allow = min
                End If

            Case Else
                ' load is 0 so utilizaion is 0. next define ich allowance must be used
                result.Util = 0
                ' With zero load, the resistance with the larger magnitude is reported, and a tie
                ' picks max.
                If System.Math.Abs(max) >= System.Math.Abs(min) Then
                    result.Allow = max
                Else
                    result.Allow = min
                End If

        End Select

        Return result

    End Function

End Module
