' Holds view state for the 2D graphic and the unit choices for its measurement and FEM displays,
' raising PropertyChanged so bound views refresh. Hit2DGraphicController keeps three pairs of
' panel visibilities where turning one on switches its partner off through the partner's own
' setter, which raises a second notification. The two measurement controllers fetch
' IHitMeasurementService from the service provider, take their starting units from it, and
' subscribe to its MeasureUnitChanged event. When that event fires they copy any unit whose symbol
' changed into their own properties. Without that service they keep their built-in default units
' and never subscribe.
Imports HIT.Project
Imports SellaVia.Measurement
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.ViewGraphic
Imports System.ComponentModel

Public Class Hit2DGraphicController
    Implements INotifyPropertyChanged
    Public Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Plan and laying-section views are exclusive: after either setter returns at most one of them
    ''' is True, though both may be False.
    ''' </summary>
    Private _PlanVisibility As Boolean = True
    Public Property PlanVisibility As Boolean
        Get
            Return _PlanVisibility
        End Get
        Set(ByVal value As Boolean)
            If _PlanVisibility <> value Then
                _PlanVisibility = value
                OnPropertyChanged("PlanVisibility")
                ' The PlanVisibility notice goes out first, then the partner's setter raises
                ' LayingSectionVisibility. The recursion stops because the partner's check then
                ' finds its own flag False. Example: Plan False and Laying True, set Plan True,
                ' then Plan is raised, Laying is set False and raised, and its check fails.
                If _PlanVisibility And _LayingSectionVisibility Then
                    LayingSectionVisibility = False
                End If
            End If
        End Set
    End Property

    Private _LayingSectionVisibility As Boolean = False
    Public Property LayingSectionVisibility As Boolean
        Get
            Return _LayingSectionVisibility
        End Get
        Set(ByVal value As Boolean)
            If _LayingSectionVisibility <> value Then
                _LayingSectionVisibility = value
                OnPropertyChanged("LayingSectionVisibility")
                If _PlanVisibility And _LayingSectionVisibility Then
                    PlanVisibility = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' No partner flag is tied to this one; setting it raises DetailGraphicVisibility when the
    ''' value actually changes.
    ''' </summary>
    Private _DetailGraphicVisibility As Boolean = False
    Public Property DetailGraphicVisibility As Boolean
        Get
            Return _DetailGraphicVisibility
        End Get
        Set(ByVal value As Boolean)
            If _DetailGraphicVisibility <> value Then
                _DetailGraphicVisibility = value
                OnPropertyChanged("DetailGraphicVisibility")
                If _PlanVisibility And _LayingSectionVisibility Then
                    PlanVisibility = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cut and bearing-situation views form the second exclusive pair, starting with the cut shown.
    ''' </summary>
    Private _CutVisibility As Boolean = True
    Public Property CutVisibility As Boolean
        Get
            Return _CutVisibility
        End Get
        Set(ByVal value As Boolean)
            If _CutVisibility <> value Then
                _CutVisibility = value
                OnPropertyChanged("CutVisibility")
                If _CutVisibility And _BearingSituationVisibility Then
                    BearingSituationVisibility = False
                End If
            End If
        End Set
    End Property

    Private _BearingSituationVisibility As Boolean = False
    Public Property BearingSituationVisibility As Boolean
        Get
            Return _BearingSituationVisibility
        End Get
        Set(ByVal value As Boolean)
            If _BearingSituationVisibility <> value Then
                _BearingSituationVisibility = value
                OnPropertyChanged("BearingSituationVisibility")
                If _CutVisibility And _BearingSituationVisibility Then
                    CutVisibility = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Element details and legend details form the third pair, starting with element details shown;
    ''' switching one off never switches the other on.
    ''' </summary>
    Private _ElementDetailsVisibility As Boolean = True
    Public Property ElementDetailsVisibility As Boolean
        Get
            Return _ElementDetailsVisibility
        End Get
        Set(ByVal value As Boolean)
            If _ElementDetailsVisibility <> value Then
                _ElementDetailsVisibility = value
                OnPropertyChanged("ElementDetailsVisibility")
                If _ElementDetailsVisibility And _LegendDetailsVisibility Then
                    LegendDetailsVisibility = False
                End If
            End If
        End Set
    End Property

    Private _LegendDetailsVisibility As Boolean = False
    Public Property LegendDetailsVisibility As Boolean
        Get
            Return _LegendDetailsVisibility
        End Get
        Set(ByVal value As Boolean)
            If _LegendDetailsVisibility <> value Then
                _LegendDetailsVisibility = value
                OnPropertyChanged("LegendDetailsVisibility")
                If _ElementDetailsVisibility And _LegendDetailsVisibility Then
                    ElementDetailsVisibility = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every setter passes its own name as a literal string, so renaming a property also needs that
    ''' string changed for bindings to refresh.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

End Class

''' <summary>
''' Tracks the linear unit used for 2D measurement labels, following the slab linear unit of the
''' application's measurement service.
''' </summary>
Public Class Hit2DMeasurementController
    Implements INotifyPropertyChanged
    Private _AppMeasureUnit As IHitMeasurementService

    ''' <summary>
    ''' Meters remain only when no IHitMeasurementService is registered; otherwise the constructor
    ''' replaces this with the service's slab unit.
    ''' </summary>
    Private _LinearUnit As MeasurementUnit(Of Linear) = Linear.m

    Private _default As Boolean = True

    Public Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' ServiceContainer 做來獲取子服務物件或事件做註冊有需要時才用
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider)

        Me.m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))

        _AppMeasureUnit = m_serviceContainer.GetService(Of IHitMeasurementService)

        ' Without the service no handler is attached, so LinearUnit changes only when it is
        ' assigned directly.
        If (Me._AppMeasureUnit IsNot Nothing) Then
            'AddHandler組合表示項目已經有傳遞服務物件
            AddHandler Me._AppMeasureUnit.MeasureUnitChanged, AddressOf AppMeasureUnit_MeasureUnitChanged
        End If

        Dim measureUnitName = String.Empty
        ' measureUnitName is set to an empty string just above, so this branch is the one
        ' taken. _default ends True and LinearUnit takes the slab unit when the service is present.
        If (measureUnitName.Length = 0) Then
            Me._default = True
            If (Me._AppMeasureUnit IsNot Nothing) Then
                ' The field is written directly, so no LinearUnit notification is raised during
                ' construction.
                Me._LinearUnit = Me._AppMeasureUnit.SlabLinearUnit
            End If
        Else
            Me._default = False
            Dim myUnits = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).GetUnits()
            For i = 0 To myUnits.GetUpperBound(0)
                If (myUnits(i).Symbol.Equals(measureUnitName)) Then
                    Me._LinearUnit = myUnits(i)
                    Return
                End If
            Next
            Me._LinearUnit = Me._AppMeasureUnit.SlabLinearUnit
        End If
    End Sub

    Public ReadOnly Property AppMeasureUnit As IHitMeasurementService
        Get
            Return _AppMeasureUnit
        End Get
    End Property

    Public Property LinearUnit As MeasurementUnit(Of Linear)
        Get
            Return Me._LinearUnit
        End Get
        Set(ByVal value As MeasurementUnit(Of Linear))
            ' The test compares references, so assigning a different instance with the same symbol
            ' still counts as a change and raises LinearUnit.
            If (Not Object.ReferenceEquals(Me._LinearUnit, value)) Then
                Me._LinearUnit = value
                OnPropertyChanged("LinearUnit")
            End If
        End Set
    End Property

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' Symbols are compared rather than references, so a same-symbol unit never replaces the
    ''' stored one. In that case LinearUnit is still raised from this controller, so listeners
    ''' still refresh.
    ''' </summary>
    Private Sub AppMeasureUnit_MeasureUnitChanged(sender As Object, e As EventArgs)
        If (Not Me._LinearUnit.Symbol.Equals(Me._AppMeasureUnit.SlabLinearUnit.Symbol)) Then
            Me.LinearUnit = _AppMeasureUnit.SlabLinearUnit
        Else
            OnPropertyChanged("LinearUnit")
        End If
    End Sub
End Class

''' <summary>
''' Keeps the units for FEM result displays (deformation, line and point loads, line and point
''' moments) in step with the application's measurement service. Each time a line unit changes, the
''' matching point unit is derived from its symbol.
''' </summary>
Public Class FemMeasurementController
    Implements INotifyPropertyChanged
    Private _AppMeasureUnit As IHitMeasurementService

    ''' <summary>
    ''' These defaults stay in force only when the service is missing; with the service present the
    ''' constructor overwrites the load, moment and deformation units.
    ''' </summary>
    Private _DeformationUnit As MeasurementUnit(Of Linear) = Linear.mm
    Private _LineloadUnit As MeasurementUnit(Of Lineload) = Lineload.kN_m
    Private _LineMomentUnit As MeasurementUnit(Of LineMoment) = LineMoment.kNm_m
    Private _PointloadUnit As MeasurementUnit(Of Pointload) = Pointload.kN
    Private _PointMomentUnit As MeasurementUnit(Of PointMoment) = PointMoment.kNm

    Public Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' ServiceContainer 做來獲取子服務物件或事件做註冊有需要時才用
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider

    Private _UnitVisible As Boolean = False

    Public Sub New(ByVal serviceContainer As IServiceProvider)

        Me.m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))

        _AppMeasureUnit = m_serviceContainer.GetService(Of IHitMeasurementService)

        If (Me._AppMeasureUnit IsNot Nothing) Then
            'AddHandler組合表示項目已經有傳遞服務物件
            AddHandler Me._AppMeasureUnit.MeasureUnitChanged, AddressOf AppMeasureUnit_MeasureUnitChanged
            ' The property setters are used rather than the fields, so the point load and point
            ' moment units are derived here too; any notifications go out before a listener can
            ' attach.
            LineloadUnit = _AppMeasureUnit.LineloadUnit
            LineMomentUnit = _AppMeasureUnit.LineMomentUnit

            ' Deformation is shown in inches when the main unit is inch or feet, and in
            ' millimeters for anything else. Example: feet gives Inch, meters gives mm.
            Select Case _AppMeasureUnit.MainLinearUnit.Name
                Case Linear.Inch.Name
                    Me.DeformationUnit = Linear.Inch
                    Exit Select
                Case Linear.Feet.Name
                    Me.DeformationUnit = Linear.Inch
                    Exit Select
                Case Else
                    Me.DeformationUnit = Linear.mm
                    Exit Select
            End Select
        End If

    End Sub

    Public ReadOnly Property AppMeasureUnit As IHitMeasurementService
        Get
            Return _AppMeasureUnit
        End Get
    End Property

    Public Property DeformationUnit As MeasurementUnit(Of Linear)
        Get
            Return Me._DeformationUnit
        End Get
        Set(ByVal value As MeasurementUnit(Of Linear))
            If (Not Object.ReferenceEquals(Me._DeformationUnit, value)) Then
                Me._DeformationUnit = value
                OnPropertyChanged("DeformationUnit")
            End If
        End Set
    End Property

    Public Property LineloadUnit As MeasurementUnit(Of Lineload)
        Get
            Return Me._LineloadUnit
        End Get
        Set(ByVal value As MeasurementUnit(Of Lineload))
            If (Not Object.ReferenceEquals(Me._LineloadUnit, value)) Then
                Me._LineloadUnit = value
                ' The point unit symbol is the line unit symbol up to its first slash, then looked
                ' up with GetUnit; for example kN/m gives kN. A symbol without a slash makes
                ' IndexOf return -1 and Substring throw ArgumentOutOfRangeException. Only
                ' LineloadUnit is raised, so PointloadUnit listeners must refresh on that event.
                Me._PointloadUnit = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).GetUnit(Me._LineloadUnit.Symbol.Substring(0, Me._LineloadUnit.Symbol.IndexOf("/")))
                OnPropertyChanged("LineloadUnit")
            End If
        End Set
    End Property

    Public Property PointloadUnit As MeasurementUnit(Of Pointload)
        Get
            Return Me._PointloadUnit
        End Get
        Set(ByVal value As MeasurementUnit(Of Pointload))
            ' Setting the point unit directly leaves the line unit as it is, so the two can
            ' disagree until the line unit next changes.
            If (Not Object.ReferenceEquals(Me._PointloadUnit, value)) Then
                Me._PointloadUnit = value
                OnPropertyChanged("PointloadUnit")
            End If
        End Set
    End Property

    Public Property LineMomentUnit As MeasurementUnit(Of LineMoment)
        Get
            Return Me._LineMomentUnit
        End Get
        Set(ByVal value As MeasurementUnit(Of LineMoment))
            If (Not Object.ReferenceEquals(Me._LineMomentUnit, value)) Then
                Me._LineMomentUnit = value
                ' Same derivation as for loads: kNm/m yields kNm, and only LineMomentUnit is
                ' raised.
                Me._PointMomentUnit = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).GetUnit(Me._LineMomentUnit.Symbol.Substring(0, Me._LineMomentUnit.Symbol.IndexOf("/")))
                OnPropertyChanged("LineMomentUnit")
            End If
        End Set
    End Property

    Public Property PointMomentUnit As MeasurementUnit(Of PointMoment)
        Get
            Return Me._PointMomentUnit
        End Get
        Set(ByVal value As MeasurementUnit(Of PointMoment))
            If (Not Object.ReferenceEquals(Me._PointMomentUnit, value)) Then
                Me._PointMomentUnit = value
                OnPropertyChanged("PointMomentUnit")
            End If
        End Set
    End Property

    Public Property UnitVisible As Boolean
        Get
            Return _UnitVisible
        End Get
        Set(ByVal value As Boolean)
            If (_UnitVisible <> value) Then
                _UnitVisible = value
                OnPropertyChanged("UnitVisible")
            End If
        End Set
    End Property

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' Each unit is reassigned only when its symbol differs from the service's, so units the
    ''' service did not change raise nothing.
    ''' </summary>
    Private Sub AppMeasureUnit_MeasureUnitChanged(sender As Object, e As EventArgs)
        If (Not Me._LineloadUnit.Symbol.Equals(Me._AppMeasureUnit.LineloadUnit.Symbol)) Then
            Me.LineloadUnit = Me._AppMeasureUnit.LineloadUnit
        End If
        If (Not Me._LineMomentUnit.Symbol.Equals(Me._AppMeasureUnit.LineMomentUnit.Symbol)) Then
            Me.LineMomentUnit = Me._AppMeasureUnit.LineMomentUnit
        End If
        ' The deformation unit is compared with the main linear unit, which usually differs. For
        ' example, main m against mm differs, so the Select reruns and assigns mm, and the setter
        ' raises DeformationUnit only if that is a different instance from the one stored.
        If (Not Me._DeformationUnit.Symbol.Equals(Me._AppMeasureUnit.MainLinearUnit.Symbol)) Then
            Select Case _AppMeasureUnit.MainLinearUnit.Name
                Case Linear.Inch.Name
                    Me.DeformationUnit = Linear.Inch
                    Exit Select
                Case Linear.Feet.Name
                    Me.DeformationUnit = Linear.Inch
                    Exit Select
                Case Else
                    Me.DeformationUnit = Linear.mm
                    Exit Select
            End Select
        End If
    End Sub
End Class
