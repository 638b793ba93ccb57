' Abstract base for a design code: derived classes supply ID, ContryCode and ContryID, and this
' class holds the defaults and display units shared by every code. Each value sits in a field with
' an initializer and is exposed through a read-only property. A derived constructor runs after
' this base constructor, so it changes a default by assigning the protected field. Lists are
' handed out as the stored instances, so callers and derived classes fill or edit them in place.
' Only Enabled can be set from outside, through IDesignCodeEnabled.
Imports SellaVia.Measurement
Imports HIT.Contract

Public MustInherit Class DesignCode
    Implements IDesignCodeEnabled

    Friend Const IsHIT2Allow As Boolean = True


    Public MustOverride ReadOnly Property ID As String Implements IDesignCodeEnabled.ID

    Public MustOverride ReadOnly Property ContryCode As Integer Implements IDesignCodeEnabled.ContryCode

    Public MustOverride ReadOnly Property ContryID As String Implements IDesignCodeEnabled.ContryID


    ''' <summary>
    ''' Returns the stored list itself. It starts empty, and nothing in this class adds to it, so
    ''' entries come from derived classes or from callers through this reference.
    ''' </summary>
    Public ReadOnly Property ConcreteCovers As List(Of SellaVia.Measurement.Linear)
        Get
            Return _ConcreteCovers
        End Get
    End Property

    ''' <summary>
    ''' Backed by a private field set to 30 mm, so unlike the protected defaults a derived class
    ''' cannot replace it. The value carries its own unit (mm), independent of MainLinearUnit.
    ''' </summary>
    Public ReadOnly Property ConcreteCoverDefault As SellaVia.Measurement.Linear
        Get
            Return _ConcreteCoverDefault
        End Get
    End Property

    Public ReadOnly Property ConcreteSlabSiteDefault As String
        Get
            Return _ConcreteSlabSiteDefault
        End Get
    End Property


    Public ReadOnly Property ConcreteBalconyDefault As String
        Get
            Return _ConcreteBalconyDefault
        End Get
    End Property

    Public ReadOnly Property WeightOfCoverDefault As Double
        Get
            Return _WeightOfCoverDefault
        End Get
    End Property

    Public ReadOnly Property BearingTypeDefault As BearingPieceType
        Get
            Return _BearingTypeDefault
        End Get
    End Property

    Public ReadOnly Property SupportTypeDefault As SupportType
        Get
            Return _SupportTypeDefault
        End Get
    End Property

    ''' <summary>
    ''' Holds the geometry case ID strings added by the constructor, in the order they were added.
    ''' </summary>
    Public ReadOnly Property GeometryCases As List(Of String)
        Get
            Return _GeometryCases
        End Get
    End Property

    Public ReadOnly Property GkBalDefaultValue As Double
        Get
            Return _gkBalDefaultValue
        End Get
    End Property

    Public ReadOnly Property IsHit1 As Boolean
        Get
            Return _IsHit1
        End Get
    End Property

    Public ReadOnly Property Approval As String
        Get
            Return _Approval
        End Get
    End Property

    ''' <summary>
    ''' Private, so entries reach this list only through the Concrete property, which returns this
    ''' same instance.
    ''' </summary>
    Private mConcrete As New List(Of Concrete)


    Public ReadOnly Property Concrete() As List(Of Concrete)
        Get
            Return mConcrete
        End Get
    End Property

    ''' <summary>
    ''' Display units for lengths: hHIT and main lengths default to centimetres and slab lengths to
    ''' metres. Derived classes may reassign these protected fields in their constructors.
    ''' </summary>
    Protected _hHITLinearUnit As MeasurementUnit(Of SellaVia.Measurement.Linear) = SellaVia.Measurement.Linear.cm

    Public ReadOnly Property MainLinearUnit As MeasurementUnit(Of SellaVia.Measurement.Linear)
        Get
            Return _MainLinearUnit
        End Get
    End Property

    Protected _MainLinearUnit As MeasurementUnit(Of SellaVia.Measurement.Linear) = SellaVia.Measurement.Linear.cm


    Public ReadOnly Property SlabLinearUnit As MeasurementUnit(Of SellaVia.Measurement.Linear)
        Get
            Return _SlabLinearUnit
        End Get
    End Property

    Protected _SlabLinearUnit As MeasurementUnit(Of SellaVia.Measurement.Linear) = SellaVia.Measurement.Linear.m
    Public ReadOnly Property hHITLinearUnit As MeasurementUnit(Of SellaVia.Measurement.Linear)
        Get
            Return _hHITLinearUnit
        End Get
    End Property

    Public ReadOnly Property LineloadUnit As MeasurementUnit(Of SellaVia.Measurement.Lineload)
        Get
            Return _LineloadUnit
        End Get
    End Property

    Public ReadOnly Property LineMomentUnit As MeasurementUnit(Of SellaVia.Measurement.LineMoment)
        Get
            Return _LineMomentUnit
        End Get
    End Property

    Public ReadOnly Property PointloadUnit As MeasurementUnit(Of SellaVia.Measurement.Pointload)
        Get
            Return _PointloadUnit
        End Get
    End Property

    Public ReadOnly Property PointMomentUnit As MeasurementUnit(Of SellaVia.Measurement.PointMoment)
        Get
            Return _PointMomentUnit
        End Get
    End Property

    Public ReadOnly Property DistributedloadUnit As MeasurementUnit(Of SellaVia.Measurement.Distributedload)
        Get
            Return _DistributedloadUnit
        End Get
    End Property

    ''' <summary>
    ''' Uses the Distributedload quantity because a modulus is force per area, like a surface load.
    ''' Its default unit is MN/m² rather than the kN/m² used for loads.
    ''' </summary>
    Public ReadOnly Property EModulUnit As MeasurementUnit(Of SellaVia.Measurement.Distributedload)
        Get
            Return _EModulUnit
        End Get
    End Property

    Public ReadOnly Property CvzSpringStiffnessUnit As MeasurementUnit(Of SellaVia.Measurement.SpringStiffness)
        Get
            Return _CvzSpringStiffnessUnit
        End Get
    End Property

    Public ReadOnly Property CmTorsionalStiffnessUnit As MeasurementUnit(Of SellaVia.Measurement.TorsionalStiffness)
        Get
            Return _CmTorsionalStiffnessUnit
        End Get
    End Property

    ''' <summary>
    ''' Default units for loads and stiffnesses: line values per metre, point loads in kN and point
    ''' moments in kNm, spring stiffness kN/m/m and torsional stiffness kNm/rad/m.
    ''' </summary>
    Protected _LineloadUnit As MeasurementUnit(Of SellaVia.Measurement.Lineload) = SellaVia.Measurement.Lineload.kN_m
    Protected _LineMomentUnit As MeasurementUnit(Of SellaVia.Measurement.LineMoment) = SellaVia.Measurement.LineMoment.kNm_m
    Protected _PointloadUnit As MeasurementUnit(Of SellaVia.Measurement.Pointload) = SellaVia.Measurement.Pointload.kN
    Protected _PointMomentUnit As MeasurementUnit(Of SellaVia.Measurement.PointMoment) = SellaVia.Measurement.PointMoment.kNm
    Protected _DistributedloadUnit As MeasurementUnit(Of SellaVia.Measurement.Distributedload) = SellaVia.Measurement.Distributedload.kN_m2
    Protected _EModulUnit As MeasurementUnit(Of SellaVia.Measurement.Distributedload) = SellaVia.Measurement.Distributedload.MN_m2
    Protected _CvzSpringStiffnessUnit As MeasurementUnit(Of SellaVia.Measurement.SpringStiffness) = SellaVia.Measurement.SpringStiffness.kN_m_m
    Protected _CmTorsionalStiffnessUnit As MeasurementUnit(Of SellaVia.Measurement.TorsionalStiffness) = SellaVia.Measurement.TorsionalStiffness.kNm_rad_m


    Public ReadOnly Property SlabLiveLoadDefaultValues As List(Of Double)
        Get
            Return _SlabLiveLoadDefaultValues
        End Get
    End Property

    ''' <summary>
    ''' Starts empty, and nothing in this class adds slab live load values. Approval likewise starts
    ''' as an empty string.
    ''' </summary>
    Protected _SlabLiveLoadDefaultValues As New List(Of Double)
    Protected _Approval As String = ""

    Public ReadOnly Property Steel As String
        Get
            Return _Steel
        End Get
    End Property

    ''' <summary>
    ''' Default reinforcement steel grade. _IsHit1 starts False, and only a derived class can change
    ''' either field.
    ''' </summary>
    Protected _Steel As String = "B500B"
    Protected _IsHit1 As Boolean = False

    ''' <summary>
    ''' The only settable property. It defaults to True through _Enabled and raises no change
    ''' notification.
    ''' </summary>
    Public Property Enabled As Boolean Implements IDesignCodeEnabled.Enabled
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value
        End Set
    End Property
    Dim _Enabled As Boolean = True
    Protected _ConcreteCovers As New List(Of Linear)
    Protected _GeometryCases As New List(Of String)
    Protected _gkBalDefaultValue As Double = 1.5

    Private _ConcreteCoverDefault As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(30.0, Linear.mm)
    Protected _WeightOfCoverDefault As Double = 1.5
    ''' <summary>
    ''' Both concrete defaults are strength-class strings, not Concrete objects.
    ''' </summary>
    Protected _ConcreteSlabSiteDefault As String = "C25/30"
    Protected _ConcreteBalconyDefault As String = "C25/30"
    Protected _BearingTypeDefault As BearingPieceType = BearingPieceType.OnePiece
    Protected _SupportTypeDefault As SupportType = SupportType.Fixed

    ''' <summary>
    ''' Runs after the field initializers above and before any derived constructor. A derived class
    ''' therefore finds all eight IDs already present and can add, remove or reorder them through
    ''' _GeometryCases.
    ''' </summary>
    Public Sub New()

        _GeometryCases.Add("Case1_1")

        _GeometryCases.Add("Case1_2")

        _GeometryCases.Add("Case2")

        _GeometryCases.Add("Case3")

        _GeometryCases.Add("Case4")

        _GeometryCases.Add("Case5")

        _GeometryCases.Add("Case6")

        _GeometryCases.Add("Case7")

    End Sub

End Class
