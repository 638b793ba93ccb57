Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports SellaVia.Common.Base
Imports SellaVia.DataBase
Imports SellaVia.Measurement
Imports HIT.Contract

''' <summary>
''' Holds allowed moment and shear resistances for both signs. Every set of an allowed value
''' recomputes utiliz_M or utiliz_V from StaticForces, so a value set while StaticForces is
''' Nothing leaves the utilization unchanged.
''' </summary>
<Serializable>
Public Class Hit2Element
    Inherits HitElement
    Implements IHit2Element



#Region "Fields"

    ''' <summary>
    ''' save the allowed resistance of an element at the point of smallest utilization
    ''' </summary>
    <Obsolete("Replaced by _allow_Mplus and _allow_Mminus")>
    <DataMember>
    Private _allow_Mminus As Double

    ''' <summary>
    ''' save the allowed moment resistance of an element at the point of bigges utilization
    ''' </summary>
    <DataMember>
    Private _allow_Mplus As Double = 0
    ''' <summary>
    ''' Gets the Allowed positive moment resistance of the element at the point of smalles utilization
    ''' </summary>
    Public Property allow_Mminus As Double Implements IHit2Element.allow_Mminus
        Get
            Return _allow_Mminus
        End Get
        Set(value As Double)
            _allow_Mminus = value
            ' Recomputes the moment utilization immediately with the new allowed value.
            SetUtiliz_M()
        End Set
    End Property

    Public Property allow_Mplus As Double Implements IHit2Element.allow_Mplus
        Get
            Return _allow_Mplus
        End Get
        Set(value As Double)
            _allow_Mplus = value
            SetUtiliz_M()
        End Set
    End Property

    ''' <summary>
    ''' save the positive allowed resistance of an element at the point of biggest utilization
    ''' </summary>
    <DataMember>
    Private _allow_Vplus As Double

    ''' <summary>
    ''' Gets the positve allowed shear resistance of an element at the point of smalles utilization
    ''' </summary>
    Public Property allow_Vplus As Double Implements IHit2Element.allow_Vplus
        Get
            Return _allow_Vplus
        End Get
        Set(value As Double)
            _allow_Vplus = value
            ' Recomputes the shear utilization immediately with the new allowed value.
            SetUtiliz_V()
        End Set
    End Property

    ''' <summary>
    ''' save the negative allowed resistance of an element at the point of smallest utilization
    ''' </summary>
    <DataMember>
    Private _allow_Vminus As Double = 0

    ''' <summary>
    ''' Gets the negative allowed shear resistance of an element at the point of smalles utilization
    ''' </summary>
    Public Property allow_Vminus As Double Implements IHit2Element.allow_Vminus
        Get
            Return _allow_Vminus
        End Get
        Set(value As Double)
            _allow_Vminus = value
            SetUtiliz_V()
        End Set
    End Property

    <DataMember> Private _unit_M As String = "kNm/m"

    Public Property unit_M As String Implements IHit2Element.unit_M
        Get
            Return _unit_M
        End Get
        Set(value As String)
            _unit_M = value
        End Set
    End Property

    <DataMember> Private _unit_V As String = "kN/m"

    Public Property unit_V As String Implements IHit2Element.unit_V
        Get
            Return _unit_V
        End Get
        Set(value As String)
            _unit_V = value
        End Set
    End Property

    Private _MainType As String = String.Empty

    Private _IsCheck_Med_RatioWithNull As Boolean = False

    Private m_fallback As IHitResistance

    ''' <summary>
    ''' Gets the fallback resisance object
    ''' </summary>
    Private ReadOnly Property IHit2Element_Fallback As IHitResistance Implements IHit2Element.Fallback
        Get
            Return m_fallback
        End Get
    End Property

    Private ReadOnly Property IHit2Element_StaticForces As IStaticForces Implements IHit2Element.StaticForces
        Get
            Return StaticForces
        End Get
    End Property

    Private ReadOnly Property IHit2Element_Data As IHit2DataElement Implements IHit2Element.Data
        Get
            Return Data
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the m_to_utiliz_M
    ''' </summary>
    ''' 
    <DataMember> Public Property M_to_utiliz_M As Double Implements IHit2Element.M_to_utiliz_M

    ''' <summary>
    ''' Gets or sets the MRes_to_utiliz_M
    ''' </summary>
    ''' 
    <DataMember> Public Property MRes_to_utiliz_M As Double Implements IHit2Element.MRes_to_utiliz_M

    ''' <summary>
    ''' Gets or sets the V_to_utiliz_V
    ''' </summary>
    ''' 
    <DataMember> Public Property V_to_utiliz_V As Double Implements IHit2Element.V_to_utiliz_V

    ''' <summary>
    ''' Gets or sets the VRes_to_utiliz_V
    ''' </summary>
    ''' 
    <DataMember> Public Property VRes_to_utiliz_V As Double Implements IHit2Element.VRes_to_utiliz_V


    ''' <summary>
    ''' Gets if the 1_3VRdStatisfied
    ''' </summary>
    Private ReadOnly Property IHit2Element_Is1_3VRdStatisfied As Boolean Implements IHit2Element.Is1_3VRdStatisfied
        Get
            Return Is1_3VRdStatisfied
        End Get
    End Property

    Public Property Is1_3VRdStatisfied As Boolean = True

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets the HeightOffset, if the Element is defined as an in
    ''' </summary>
    ''' <value>The height offset.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IHit2Element_HeightOffset As HeightOffsetType Implements IHit2Element.HeightOffset
        Get
            Return HeightOffset
        End Get
    End Property

    Public Property HeightOffset As HeightOffsetType = 0

    Public ReadOnly Property BuildingPhysics As IBuildingPhysics = New BuildingPhysics() Implements IHit2Element.BuildingPhysics

    Public ReadOnly Property Costs As ICosts = New Costs() Implements IHit2Element.Costs

    Public Property DefaultSortIndex As Integer = -1 Implements IHit2Element.DefaultSortIndex

    Public Property ConcreteEdgeFailure As IConcreteEdgeFailure Implements IHit2Element.ConcreteEdgeFailure

    ''' <summary>
    ''' Gets or sets the IsElementOnTheHeadOfTheOnetrackOEdge
    ''' </summary>
    ''' <value>
    ''' <c>true</c> if this instance is element on the head; otherwise, <c>false</c>.
    ''' </value>
    Public Overrides Property IsElementOnTheHead As Boolean Implements IHit2Element.IsElementOnTheHead
        Get
            Return MyBase.IsElementOnTheHead
        End Get
        Set(value As Boolean)
            MyBase.IsElementOnTheHead = value
        End Set
    End Property


    ''' <summary>
    ''' Gets a value indicating whether the Med/Ved Ratio limitation is given. Only true for MV, or MD Check.
    ''' </summary>
    ''' <value>
    '''   <c>true</c> if [is med ved ratio success]; otherwise, <c>false</c>.
    ''' </value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsMedVedRatioSuccess As Boolean Implements IHit2Element.IsMedVedRatioSuccess
        Get

            ' The check passes for any type other than MV, MD and MVX. It also passes when
            ' Ved_Ratio is 0, and when Med_Ratio is below 0.0001 in magnitude unless zero
            ' checking is switched on.
            If (
                    Not (_MainType = "MV" Or _MainType = "MD" Or _MainType = "MVX") _
                   OrElse Ved_Ratio = 0.0 OrElse (Not _IsCheck_Med_RatioWithNull And Math.Abs(Med_Ratio) < 0.0001)) Then Return True

            ' Otherwise Med_Ratio must be negative, or exactly 0 with zero checking on, and
            ' |Med|/Ved plus a 0.001 tolerance must reach the limit. Example: Med -0.149 and
            ' Ved 1 give 0.149 + 0.001 = 0.150 >= 0.15, a pass. A positive Med_Ratio fails.
            Return (_MainType = "MV" Or _MainType = "MD" Or _MainType = "MVX") _
                      And (Med_Ratio < 0.0 Or (_IsCheck_Med_RatioWithNull AndAlso Med_Ratio = 0.0)) _
                      And Ved_Ratio > 0.0 And Math.Abs(Med_Ratio) / Ved_Ratio + 0.001 >= _LimitMedVedRatio

        End Get
    End Property

    ''' <summary>
    ''' Gets the limit med ved ratio.
    ''' </summary>
    ''' <value>The limit med ved ratio.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property LimitMedVedRatio As Double = 0.15 Implements IHit2Element.LimitMedVedRatio

    ''' <summary>
    ''' Gets the med ratio
    ''' </summary>
    ''' <value>The med ratio.</value>
    ''' <remarks></remarks>
    Private ReadOnly Property IHit2Element_Med_Ratio As Double Implements IHit2Element.Med_Ratio
        Get
            Return Med_Ratio
        End Get
    End Property

    ''' <summary>
    ''' Gets the ved ratio.
    ''' </summary>
    ''' <value>The ved ratio.</value>
    ''' <remarks></remarks>
    Private ReadOnly Property IHit2Element_Ved_Ratio As Double Implements IHit2Element.Ved_Ratio
        Get
            Return Ved_Ratio
        End Get
    End Property

    ''' <summary>
    ''' Gets the med ved ratio.
    ''' </summary>
    ''' <value>The med ved ratio.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property MedVedRatio As Double Implements IHit2Element.MedVedRatio
        Get
            ' FK and an all-zero pair give 0. With Ved_Ratio 0 and a nonzero Med_Ratio, the
            ' Double division yields infinity instead of throwing. Example: Med -0.3 and Ved 2
            ' give 0.15.
            If (_MainType = "FK" OrElse (
                Med_Ratio = 0 And Ved_Ratio = 0)) Then
                Return 0.0
            End If

            Return Math.Abs(Med_Ratio) / Ved_Ratio

        End Get

    End Property

    ''' <summary>
    ''' Gets the static forces of this element
    ''' </summary>
    ''' <value>The static forces.</value>
    <DataMember>
    Public Property StaticForces As IStaticForces

    ''' <summary>
    ''' Gets or sets the med ratio.
    ''' </summary>
    ''' <value>The med ratio.</value>
    ''' <remarks></remarks>
    <DataMember>
    Public Property Med_Ratio As Double

    ''' <summary>
    ''' Gets or sets the ved ratio.
    ''' </summary>
    ''' <value>The ved ratio.</value>
    ''' <remarks></remarks>
    <DataMember>
    Public Property Ved_Ratio As Double

    ''' <summary>
    ''' Gets or sets if the med and ved ratio will be checked with a null value
    ''' </summary>
    ''' <value>
    '''   <c>true</c> if [set_ is check_ med_ ratio with null]; otherwise, <c>false</c>.
    ''' </value>
    ''' <remarks></remarks>
    Public WriteOnly Property IsCheck_Med_RatioWithNull As Boolean
        Set(value As Boolean)
            ' Only IsMedVedRatioSuccess reads this; when true, a Med_Ratio of exactly 0 is
            ' checked instead of passing.
            _IsCheck_Med_RatioWithNull = value
        End Set
    End Property

    Public Property Data As IHit2DataElement

    ''' <summary>
    ''' Gets or sets the fallback resisance object
    ''' </summary>
    Public Property Fallback As IHitResistance
        Get
            Return m_fallback
        End Get
        Set(value As IHitResistance)
            m_fallback = value
        End Set
    End Property

    ''' <summary>
    ''' The ratio checks compare this text exactly against MV, MD, MVX and FK.
    ''' </summary>
    Public Overrides Property MainType As String
        Get
            Return _MainType
        End Get
        Set(value As String)
            _MainType = value
        End Set
    End Property

#End Region

#Region "methods"

#Region "utiliz_M & utiliz_V"

    ''' <summary>
    ''' set the utiliz_M
    ''' </summary>
    Protected Overrides Sub SetUtiliz_M()
        ' Without forces nothing is computed, and the previous _utiliz_M is kept.
        If StaticForces Is Nothing Then Return
        Dim _M As Double = 0.0
        Dim _MRes As Double = 0.0

        ' Line forces are read in kNm/m and point forces in kNm. If both interfaces are
        ' implemented, the point values win because they are read last.
        If TypeOf StaticForces Is IHit2StaticForcesLine Then
            Dim _MForcesLine = DirectCast(StaticForces, IHit2StaticForcesLine)
            _M = _MForcesLine.maxM.Value(LineMoment.kNm_m)
            _MRes = _MForcesLine.minM.Value(LineMoment.kNm_m)

        End If
        If TypeOf StaticForces Is IHit2StaticForcesPoint Then
            Dim _MForcesPoint = DirectCast(StaticForces, IHit2StaticForcesPoint)
            _M = _MForcesPoint.maxM.Value(PointMoment.kNm)
            _MRes = _MForcesPoint.minM.Value(PointMoment.kNm)
        End If

        'Positiv
        Dim _utilizMAMin As Double = Double.MaxValue
        Dim _utilizMAMinRes As Double = 0.0
        ' A nonzero moment is divided by the allowed value of the same sign. A zero allowed
        ' value is False in the If, so the utilization stays Double.MaxValue. Example: M 20,
        ' _LoadFactor 1.35 and allow_Mplus 30 give |20*1.35/30| = 0.9, rounded to four places.
        Select Case _M
            Case Is > 0.0
                If Me._allow_Mplus Then
                    _utilizMAMin = Math.Round(Math.Abs((_M * _LoadFactor / Me._allow_Mplus)), 4)
                    _utilizMAMinRes = Me._allow_Mplus
                End If
            Case Is < 0.0
                If Me._allow_Mminus Then
                    _utilizMAMin = Math.Round(Math.Abs((_M * _LoadFactor / Me._allow_Mminus)), 4)
                    _utilizMAMinRes = Me._allow_Mminus
                End If
            ' A zero moment gives utilization 0. The reported resistance is the allowed value
            ' with the larger magnitude, with allow_Mplus taken on a tie.
            Case Else
                _utilizMAMin = 0.0
                If Math.Abs(Me._allow_Mplus) >= Math.Abs(Me._allow_Mminus) Then
                    _utilizMAMinRes = Me._allow_Mplus
                Else
                    _utilizMAMinRes = Me._allow_Mminus
                End If
        End Select

        'Negative
        Dim _utilizMAMax As Double = Double.MaxValue
        Dim _utilizMAMaxRes As Double = 0.0
        ' The minM extreme is checked the same way, each sign against its own allowed value.
        Select Case _MRes
            Case Is > 0.0
                If Me._allow_Mplus Then
                    _utilizMAMax = Math.Round(Math.Abs((_MRes * _LoadFactor / Me._allow_Mplus)), 4)
                    _utilizMAMaxRes = Me._allow_Mplus
                End If
            Case Is < 0.0
                If Me._allow_Mminus Then
                    _utilizMAMax = Math.Round(Math.Abs((_MRes * _LoadFactor / Me._allow_Mminus)), 4)
                    _utilizMAMaxRes = Me._allow_Mminus
                End If
            Case Else
                _utilizMAMax = 0.0
                If Math.Abs(Me._allow_Mplus) >= Math.Abs(Me._allow_Mminus) Then
                    _utilizMAMaxRes = Me._allow_Mplus
                Else
                    _utilizMAMaxRes = Me._allow_Mminus
                End If
        End Select

        ' The worse of the two extremes becomes the element's moment utilization.
        Me._utiliz_M = Math.Max(_utilizMAMin, _utilizMAMax)

        ' The moment and resistance of the deciding extreme are stored for reporting. On a
        ' tie, the minM side is reported.
        If _utilizMAMin > _utilizMAMax Then
            M_to_utiliz_M = _M
            MRes_to_utiliz_M = _utilizMAMinRes
        Else
            M_to_utiliz_M = _MRes
            MRes_to_utiliz_M = _utilizMAMaxRes
        End If
    End Sub

    ''' <summary>
    ''' set the utiliz_V
    ''' </summary>
    Protected Overrides Sub SetUtiliz_V()
        ' Without forces nothing is computed, and the previous _utiliz_V is kept.
        If StaticForces Is Nothing Then Return
        Dim _V As Double = 0.0
        Dim _VRes As Double = 0.0

        ' Line forces are read in kN/m and point forces in kN. If both interfaces are
        ' implemented, the point values are used.
        If TypeOf StaticForces Is IHit2StaticForcesLine Then
            Dim _VForcesLine = DirectCast(StaticForces, IHit2StaticForcesLine)
            _V = _VForcesLine.maxV.Value(Lineload.kN_m)
            _VRes = _VForcesLine.minV.Value(Lineload.kN_m)
        End If
        If TypeOf StaticForces Is IHit2StaticForcesPoint Then
            Dim _VForcesPoint = DirectCast(StaticForces, IHit2StaticForcesPoint)
            _V = _VForcesPoint.maxV.Value(Pointload.kN)
            _VRes = _VForcesPoint.minV.Value(Pointload.kN)
        End If

        'Positiv

        Dim _utilzVAMin As Double = Double.MaxValue
        Dim _utilizVAMinRes As Double = 0.0
        ' Same rules as the moment case. A zero allowed value leaves Double.MaxValue, and a
        ' zero force gives 0 with the larger-magnitude resistance reported.
        Select Case _V
            Case Is > 0.0
                If Me._allow_Vplus Then
                    _utilzVAMin = Math.Round(Math.Abs((_V * _LoadFactor / Me._allow_Vplus)), 4)
                    _utilizVAMinRes = Me._allow_Vplus
                End If
            Case Is < 0.0
                If Me._allow_Vminus Then
                    _utilzVAMin = Math.Round(Math.Abs((_V * _LoadFactor / Me._allow_Vminus)), 4)
                    _utilizVAMinRes = Me._allow_Vminus

                End If
            Case Else
                _utilzVAMin = 0.0
                If Math.Abs(Me._allow_Vplus) >= Math.Abs(Me._allow_Vminus) Then
                    _utilizVAMinRes = Me._allow_Vplus
                Else
                    _utilizVAMinRes = Me._allow_Vminus
                End If
        End Select

        'Negativ

        Dim _utilzVAMax As Double = Double.MaxValue
        Dim _utilizVAMaxRes As Double = 0.0
        Select Case _VRes
            Case Is > 0.0
                If Me._allow_Vplus Then
                    _utilzVAMax = Math.Round(Math.Abs((_VRes * _LoadFactor / Me._allow_Vplus)), 4)
                    _utilizVAMaxRes = Me._allow_Vplus
                End If
            Case Is < 0.0
                If Me._allow_Vminus Then
                    _utilzVAMax = Math.Round(Math.Abs((_VRes * _LoadFactor / Me._allow_Vminus)), 4)
                    _utilizVAMaxRes = Me._allow_Vminus
                End If
            Case Else
                _utilzVAMax = 0.0
                If Math.Abs(Me._allow_Vplus) >= Math.Abs(Me._allow_Vminus) Then
                    _utilizVAMaxRes = Me._allow_Vplus
                Else
                    _utilizVAMaxRes = Me._allow_Vminus
                End If
        End Select


        ' The worse of the two extremes becomes the element's shear utilization. On a tie, the
        ' minV side is reported below.
        Me._utiliz_V = Math.Max(_utilzVAMin, _utilzVAMax)

        If _utilzVAMin > _utilzVAMax Then
            V_to_utiliz_V = _V
            VRes_to_utiliz_V = _utilizVAMinRes
        Else
            V_to_utiliz_V = _VRes
            VRes_to_utiliz_V = _utilizVAMaxRes
        End If
    End Sub

#End Region

#Region "IComparable(of IHit2Element)"

    ''' <summary>
    ''' Orders by the magnitude of allow_Mminus, then of allow_Vplus, then by Type. Signs are
    ''' ignored, so -30 and 30 compare equal. allow_Mplus and allow_Vminus play no part in the
    ''' order.
    ''' </summary>
    Public Function CompareTo(other As IHit2Element) As Integer Implements IComparable(Of IHit2Element).CompareTo

        'Compare the allow_Mminus
        Dim result As Integer = Math.Abs(Me.allow_Mminus).CompareTo(Math.Abs(other.allow_Mminus))

        If (result = 0) Then
            'If the allow_mminus is equal - comapre the allow_vplus values
            result = Math.Abs(Me.allow_Vplus).CompareTo(Math.Abs(other.allow_Vplus))
        End If

        If (result = 0) Then
            'If allow_vplus is equal compare the type
            result = Me.Type.CompareTo(other.Type)
        End If

        'else return the src result
        Return result
    End Function

#End Region

#End Region
End Class
