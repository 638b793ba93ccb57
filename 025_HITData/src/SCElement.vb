' Holds one element's geometry and article data with its allowable moments and shear, and derives
' utilization ratios from the static forces assigned to it. Setting StaticForces stores them and
' recomputes the positive-moment, negative-moment and shear ratios in that order, each against its
' matching allow_ value. utiliz_M and utiliz_V are not stored: they are computed from those ratios
' on every read, and anything written to them is discarded. Clone deep-copies through binary
' serialization, and CompareTo ranks elements by absolute shear utilization.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Contract.Sc

<Serializable, DebuggerDisplay("{Type}")>
Public Class SCElement
    Implements IScElement

    Private m_StaticForces As IScForces

#Region "Geometry"

    Public Property Position As String Implements IScElement.Position
    Public Property Type As String Implements IScElement.Type
    Public Property MainType As String Implements IScElement.MainType
    Public Property Length As Double Implements IScElement.Length
    Public Property h As Double Implements IScElement.h
    ''' <summary>
    ''' Returns the governing moment ratio, so with utiliz_Mplus 0.4 and utiliz_Mminus 0.7 it
    ''' returns 0.7. The empty setter meets the interface's writable property but ignores whatever
    ''' is assigned.
    ''' </summary>
    Public Property utiliz_M As Double Implements IHitElement.utiliz_M
        Get
            Return Math.Max(utiliz_Mplus, utiliz_Mminus)
        End Get
        Set(Value As Double)

        End Set
    End Property

    ''' <summary>
    ''' Always mirrors utiliz_Vplus, and assigning to it has no effect.
    ''' </summary>
    Public Property utiliz_V As Double Implements IHitElement.utiliz_V
        Get
            Return utiliz_Vplus

        End Get
        Set(Value As Double)

        End Set
    End Property



    Public Sub New()
        IsElementOnTheHead = False
    End Sub

#End Region

#Region "Weights and Price"

    Public Property Weight As Double Implements IScElement.Weight
    Public Property ArticleNumber As String Implements IScElement.ArticleNumber
    Public Property LoadFactor As Double Implements IScElement.LoadFactor

#End Region


#Region "Calculation Values"
    Private _IsElementOnTheHead As Boolean

    ''' <summary>
    ''' One property serves the IsElementOnTheHead member of both interfaces.
    ''' </summary>
    Public Property IsElementOnTheHead As Boolean Implements IScElement.IsElementOnTheHead, IHitElement.IsElementOnTheHead
        Get
            Return _IsElementOnTheHead
        End Get
        Set(Value As Boolean)
            _IsElementOnTheHead = Value
        End Set
    End Property


    ''' <summary>
    ''' These allowable values are created with the object and have no setters; the ratio methods
    ''' read them each time StaticForces is assigned.
    ''' </summary>
    Public ReadOnly Property allow_Mminus As PointMoment = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Create() Implements IScElement.allow_Mminus
    Public ReadOnly Property allow_Mplus As PointMoment = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Create() Implements IScElement.allow_Mplus
    Public ReadOnly Property allow_Vplus As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create() Implements IScElement.allow_Vplus

    Public Property utiliz_Mminus As Double Implements IScElement.utiliz_Mminus
    Public Property utiliz_Mplus As Double Implements IScElement.utiliz_Mplus
    Public Property utiliz_Vplus As Double Implements IScElement.utiliz_Vplus


    Public Property StaticForces As IScForces Implements IScElement.StaticForces
        Set(Value As IScForces)
            m_StaticForces = Value
            SetUtiliz_maxM()
            SetUtiliz_minM()
            SetUtiliz_maxV()
        End Set
        Get
            Return m_StaticForces
        End Get
    End Property
    Public Property Data As IHit2DataElement Implements IScElement.Data

#End Region

#Region "Delegates"
    ''' <summary>
    ''' Deep copy through a serialization round trip; Data and StaticForces must be serializable
    ''' too, or Serialize throws.
    ''' </summary>
    Function Clone() As Object Implements ICloneable.Clone
        Dim ms = New System.IO.MemoryStream()
        Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        formatter.Serialize(ms, Me)
        ms.Seek(0, System.IO.SeekOrigin.Begin)
        Dim returnObject = formatter.Deserialize(ms)
        ms.Close()
        Return returnObject
    End Function

    ''' <summary>
    ''' Compares the computed utiliz_V, which is utiliz_Vplus, on both sides by its absolute value.
    ''' </summary>
    Public Function CompareTo(other As IScElement) As Integer Implements IScElement.CompareTo

        Return Math.Abs(utiliz_V).CompareTo(Math.Abs(other.utiliz_V))
    End Function


#End Region


    Private Sub SetUtiliz_maxM()
        If StaticForces Is Nothing Then
            utiliz_Mplus = 0
            Exit Sub
        End If

        ' For a zero allowable moment, a demand under 1e-6 in SI units gives 0 and any larger
        ' demand gives positive infinity. Otherwise maxMEd 3 over allow_Mplus 6 gives 0.5.
        If allow_Mplus.ValueSI = 0 Then
            If Math.Abs(StaticForces.maxMEd.ValueSI) < 0.000001 Then

                utiliz_Mplus = 0
            Else
                utiliz_Mplus = Double.PositiveInfinity
            End If

        Else
            utiliz_Mplus = StaticForces.maxMEd / allow_Mplus

        End If

    End Sub
    Private Sub SetUtiliz_minM()
        If StaticForces Is Nothing Then
            utiliz_Mminus = 0
            Exit Sub
        End If

        If allow_Mminus.ValueSI = 0 Then
            If Math.Abs(StaticForces.minMEd.ValueSI) < 0.000001 Then

                utiliz_Mminus = 0
            Else
                utiliz_Mminus = Double.PositiveInfinity
            End If

        Else
            ' Taking the absolute value makes this ratio non-negative whatever the signs: minMEd
            ' -4 over allow_Mminus 8 gives 0.5 rather than -0.5, so it can be compared directly
            ' with utiliz_Mplus in utiliz_M.
            utiliz_Mminus = Math.Abs(StaticForces.minMEd / allow_Mminus)

        End If

    End Sub
    Private Sub SetUtiliz_maxV()
        If StaticForces Is Nothing Then
            utiliz_Vplus = 0
            Exit Sub
        End If

        ' Shear follows the same zero-allowance rule as the moments, with maxVEd measured against
        ' allow_Vplus.
        If allow_Vplus.ValueSI = 0 Then
            If Math.Abs(StaticForces.maxVEd.ValueSI) < 0.000001 Then

                utiliz_Vplus = 0
            Else
                utiliz_Vplus = Double.PositiveInfinity
            End If

        Else
            utiliz_Vplus = StaticForces.maxVEd / allow_Vplus

        End If
    End Sub

End Class
