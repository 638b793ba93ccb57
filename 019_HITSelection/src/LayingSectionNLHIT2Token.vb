' Holds the outcome of one laying-section check as a serializable value object. It carries
' required and provided areas, Ed/Rd force, moment and shear pairs (each with an _n twin), bar
' counts, bar diameters, a Beta ratio and a MainType string. Measurement values live in private
' fields created up front and are exposed through read-only properties, while the counts, Beta and
' MainType can be written. Pass or fail is not stored: IsSuccessful works it out from Beta on
' every read, so Beta must be assigned before that flag means anything.
Imports HIT.Contract
Imports SellaVia.Measurement

''' <summary>
''' Serializable lets runtime formatters write the whole token, including the backing fields behind
''' the auto-properties. Any field type added later must also be serializable, or serialization of
''' the token fails.
''' </summary>
<Serializable()> _
Public Class LayingSectionNLHIT2Token
    Implements ILayingSectionNLHIT2Token
    ''' <summary>
    ''' Each measurement field starts from the factory Create call instead of being left as Nothing,
    ''' so a getter read before any result is written does not return an unassigned field.
    ''' </summary>
    Private m_AsTprov As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create
    Private m_AsTreq As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create
    Private m_AsTprov_n As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create
    Private m_AsTreq_n As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create
    Private m_AsSprov As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create
    Private m_AsSreq As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create
    Private m_AsSreq_n As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create
    Private m_AsSprov_n As Surface = MeasurementBase(Of Surface, MeasurementUnit(Of Surface)).Create

    ''' <summary>
    ''' Ed and Rd fields come in matched pairs, each with an _n twin, and every one of them has its
    ''' own read-only property further down.
    ''' </summary>
    Private m_FcEd As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create
    Private m_FcEd_n As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create
    Private m_FcRd As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create
    Private m_FcRd_n As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create

    Private m_MEd As PointMoment = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Create
    Private m_MEd_n As PointMoment = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Create
    Private m_MRd As PointMoment = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Create
    Private m_MRd_n As PointMoment = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).Create

    Private m_VEd As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create
    Private m_VEd_n As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create
    Private m_VRd As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create
    Private m_VRd_n As Pointload = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).Create

    Private m_dsSB As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create
    ''' <summary>
    ''' This is the only measurement field created with an explicit value: 12 in Linear.mm units. A
    ''' token that is never filled therefore still reports that diameter, while dsSB starts from the
    ''' parameterless Create.
    ''' </summary>
    Private m_dsTB As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(12, Linear.mm)

    ''' <summary>
    ''' Beta is a plain Double, so a fresh token holds 0.0. Since 0.0 &lt;= 1.03, IsSuccessful reads
    ''' True until a real ratio is assigned.
    ''' </summary>
    Private m_Beta As Double

    ''' <summary>
    ''' Counts are stored as given; nothing in this class clamps negative values or ties the counts
    ''' to the diameters or areas.
    ''' </summary>
    Public Property CSBCount As Integer Implements ILayingSectionNLHIT2Token.CSBCount
    Public Property ShearBarCount As Integer Implements ILayingSectionNLHIT2Token.ShearBarCount
    Public Property TensionBarCount As Integer Implements ILayingSectionNLHIT2Token.TensionBarCount

    Public ReadOnly Property AsTprov As Surface Implements ILayingSectionNLHIT2Token.AsTprov
        Get
            Return m_AsTprov
        End Get
    End Property

    Public ReadOnly Property AsTprov_n As Surface Implements ILayingSectionNLHIT2Token.AsTprov_n
        Get
            Return m_AsTprov_n
        End Get
    End Property

    Public ReadOnly Property AsTreq As Surface Implements ILayingSectionNLHIT2Token.AsTreq
        Get
            Return m_AsTreq
        End Get
    End Property

    Public ReadOnly Property AsTreq_n As Surface Implements ILayingSectionNLHIT2Token.AsTreq_n
        Get
            Return m_AsTreq_n
        End Get
    End Property

    Public ReadOnly Property AsSprov As Surface Implements ILayingSectionNLHIT2Token.AsSprov
        Get
            Return m_AsSprov
        End Get
    End Property

    Public ReadOnly Property AsSreq As Surface Implements ILayingSectionNLHIT2Token.AsSreq
        Get
            Return m_AsSreq
        End Get
    End Property

    Public ReadOnly Property FcEd As Pointload Implements ILayingSectionNLHIT2Token.FcEd
        Get
            Return m_FcEd
        End Get
    End Property

    Public ReadOnly Property FcRd As Pointload Implements ILayingSectionNLHIT2Token.FcRd
        Get
            Return m_FcRd
        End Get
    End Property

    Public ReadOnly Property IsSuccessful As Boolean Implements ILayingSectionNLHIT2Token.IsSuccessful
        Get
            ' The result comes from Beta on every read. A Beta of 1.03 gives True and 1.031 gives
            ' False. NaN also gives False, because every comparison with NaN is false.
            Return m_Beta <= 1.03
        End Get
    End Property

    Public ReadOnly Property MEd As PointMoment Implements ILayingSectionNLHIT2Token.MEd
        Get
            Return m_MEd
        End Get
    End Property

    Public ReadOnly Property MRd As PointMoment Implements ILayingSectionNLHIT2Token.MRd
        Get
            Return m_MRd
        End Get
    End Property

    Public ReadOnly Property MRd_n As PointMoment Implements ILayingSectionNLHIT2Token.MRd_n
        Get
            Return m_MRd_n
        End Get
    End Property

    Public ReadOnly Property VEd As Pointload Implements ILayingSectionNLHIT2Token.VEd
        Get
            Return m_VEd
        End Get
    End Property

    Public ReadOnly Property VEd_n As Pointload Implements ILayingSectionNLHIT2Token.VEd_n
        Get
            Return m_VEd_n
        End Get
    End Property

    Public ReadOnly Property VRd As Pointload Implements ILayingSectionNLHIT2Token.VRd
        Get
            Return m_VRd
        End Get
    End Property

    Public ReadOnly Property dsSB As Linear Implements ILayingSectionNLHIT2Token.dsSB
        Get
            Return m_dsSB
        End Get
    End Property

    Public ReadOnly Property dsTB As Linear Implements ILayingSectionNLHIT2Token.dsTB
        Get
            Return m_dsTB
        End Get
    End Property

    Public ReadOnly Property VRd_n As Pointload Implements ILayingSectionNLHIT2Token.VRd_n
        Get
            Return m_VRd_n
        End Get
    End Property

    ''' <summary>
    ''' Beta is the only numeric result here with a setter. Changing it changes IsSuccessful at
    ''' once, since that flag keeps no copy.
    ''' </summary>
    Public Property Beta As Double Implements ILayingSectionNLHIT2Token.Beta
        Get
            Return m_Beta
        End Get
        Set(ByVal value As Double)
            m_Beta = value
        End Set
    End Property

    Public ReadOnly Property FcEd_n As Pointload Implements ILayingSectionNLHIT2Token.FcEd_n
        Get
            Return m_FcEd_n
        End Get
    End Property

    Public ReadOnly Property FcRd_n As Pointload Implements ILayingSectionNLHIT2Token.FcRd_n
        Get
            Return m_FcRd_n
        End Get
    End Property

    Public ReadOnly Property AsSreq_n As Surface Implements ILayingSectionNLHIT2Token.AsSreq_n
        Get
            Return m_AsSreq_n
        End Get
    End Property

    Public ReadOnly Property AsSprov_n As Surface Implements ILayingSectionNLHIT2Token.AsSprov_n
        Get
            Return m_AsSprov_n
        End Get
    End Property

    ''' <summary>
    ''' CSB_n and CSB_p are independent integers next to CSBCount, and nothing here keeps the three
    ''' consistent.
    ''' </summary>
    Public Property CSB_n As Integer Implements ILayingSectionNLHIT2Token.CSB_n
    Public Property CSB_p As Integer Implements ILayingSectionNLHIT2Token.CSB_p

    Public ReadOnly Property MEd_n As PointMoment Implements ILayingSectionNLHIT2Token.MEd_n
        Get
            Return m_MEd_n
        End Get
    End Property

    ''' <summary>
    ''' MainType is free text with no validation here, and it stays Nothing until something assigns
    ''' it.
    ''' </summary>
    Public Property MainType As String Implements ILayingSectionNLHIT2Token.MainType
End Class
