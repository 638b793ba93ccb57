' Holds one element's geometry, article and weight data with its design resistances, and derives
' utilization ratios from them. Assigning StaticForces is the only trigger: its setter stores the
' forces and recomputes the parallel, perpendicular and moment ratios from the current
' HRdParallel, HRdPerpendicular and MRd. Set the resistances before the forces, because changing
' them later leaves the stored ratios as they were until StaticForces is assigned again. Clone
' deep-copies through a binary serialization round trip, and CompareTo orders elements by the size
' of their shear utilization.
Imports SellaVia.Common
Imports HIT.Contract
Imports SellaVia.Measurement

<Serializable, DebuggerDisplay("{Type}")>
Public Class HTElement
    Implements IHTElement

    Public Sub New()
        ' Position starts as an empty string, while the other string properties stay Nothing until
        ' they are assigned.
        Position = String.Empty
    End Sub
    Public Property Position As String Implements IHTElement.Position
    Public Property Type As String Implements IHTElement.Type
    Public Property MainType As String Implements IHTElement.MainType
    Public Property Length As Double Implements IHTElement.Length
    Public Property h As Double Implements IHTElement.h

    Public Property utiliz_M As Double Implements IHTElement.utiliz_M
    Public Property utiliz_V As Double Implements IHTElement.utiliz_V

    Public Property Weight As Double Implements IHTElement.Weight
    Public Property ArticleNumber As String Implements IHTElement.ArticleNumber
    Public Property LoadFactor As Double Implements IHTElement.LoadFactor

    Public Property Data As IHit2DataElement Implements IHTElement.Data

    Public Property IsElementOnTheHead As Boolean = False Implements IHTElement.IsElementOnTheHead

    Public Property utiliz_HII As Double Implements IHTElement.utiliz_HII
    Public Property utiliz_HL As Double Implements IHTElement.utiliz_HL
    Public Property StaticForces As IHTForces Implements IHTElement.StaticForces
        Set(Value As IHTForces)
            m_StaticForces = Value
            SetUtiliz_HParallel()
            SetUtiliz_HPerpendicular()
            SetUtiliz_M()
        End Set
        Get
            Return m_StaticForces
        End Get
    End Property

    Public Property HRdParallel As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create() Implements IHTElement.HRdParallel
    Public Property HRdPerpendicular As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create() Implements IHTElement.HRdPerpendicular
    Public Property MRd As PointMoment = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Create() Implements IHTElement.MRd

    ''' <summary>
    ''' Every object reachable from this one, including Data and StaticForces, must be serializable
    ''' or Serialize throws; the result is a separate object graph returned as Object.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim ms = New System.IO.MemoryStream()
        Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        formatter.Serialize(ms, Me)
        ms.Seek(0, System.IO.SeekOrigin.Begin)
        Dim returnObject = formatter.Deserialize(ms)
        ms.Close()
        Return returnObject
    End Function

    ''' <summary>
    ''' Compares absolute values, so a utiliz_V of -0.8 ranks above 0.5.
    ''' </summary>
    Public Function CompareTo(other As IHTElement) As Integer Implements IHTElement.CompareTo
        Return Math.Abs(utiliz_V).CompareTo(Math.Abs(other.utiliz_V))
    End Function

    Private Sub SetUtiliz_HParallel()
        If StaticForces Is Nothing Then
            utiliz_HII = 0
            Exit Sub
        End If

        ' A zero resistance is never divided by: a force under 1e-6 in SI units counts as none and
        ' gives 0, and any larger force gives positive infinity. Otherwise HSd_parallel 5 over
        ' HRdParallel 10 gives 0.5.
        If HRdParallel.ValueSI = 0 Then
            If Math.Abs(StaticForces.HSd_parallel.ValueSI) < 0.000001 Then

                utiliz_HII = 0
            Else
                utiliz_HII = Double.PositiveInfinity
            End If

        Else
            utiliz_HII = StaticForces.HSd_parallel / HRdParallel

        End If

    End Sub
    Private Sub SetUtiliz_HPerpendicular()
        If StaticForces Is Nothing Then
            utiliz_HL = 0
            Exit Sub
        End If

        ' Applies the same zero-resistance rule as the parallel case, to the perpendicular force.
        If HRdPerpendicular.ValueSI = 0 Then
            If Math.Abs(StaticForces.HSd_perpendicular.ValueSI) < 0.000001 Then

                utiliz_HL = 0
            Else
                utiliz_HL = Double.PositiveInfinity
            End If

        Else
            utiliz_HL = StaticForces.HSd_perpendicular / HRdPerpendicular

        End If

    End Sub
    Private Sub SetUtiliz_M()
        If StaticForces Is Nothing Then
            utiliz_M = 0
            Exit Sub
        End If

        ' Applies the same rule to moments: a zero MRd gives 0 or positive infinity, depending on
        ' whether MSd is below 1e-6.
        If MRd.ValueSI = 0 Then
            If Math.Abs(StaticForces.MSd.ValueSI) < 0.000001 Then

                utiliz_M = 0
            Else
                utiliz_M = Double.PositiveInfinity
            End If

        Else
            utiliz_M = StaticForces.MSd / MRd

        End If

    End Sub

    Private m_StaticForces As IHTForces
End Class
