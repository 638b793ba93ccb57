' Base form for views that show values in the user's current measurement units. The constructor
' gets the view controller and then subscribes to unit-change and name-change notifications from
' application services. When the units change, the form lets derived forms rewrite their fields,
' then takes the new units as its own. Derived forms override the two empty refresh hooks and call
' the ControlRefresh helpers to convert and relabel each field.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports SellaVia.Common
Imports SellaVia.Kernel
Imports SellaVia
Imports SellaVia.Windows

Public Class frmViewBase

#Region " Properities "

    ''' <summary>
    ''' Stays Nothing if the controller lookup fails or the service is missing, and then no
    ''' unit-change handler is added.
    ''' </summary>
    Protected locAppMeasureUnit As IHitMeasurementService

    ''' <summary>
    ''' 当前的主梁尺寸测量单位
    ''' </summary>
    ''' <remarks></remarks>
    Protected CurrentMainLinearUnit As MeasurementUnit(Of Linear) = Nothing
    ''' <summary>
    ''' The Current* fields hold the units the on-screen values are shown in, which may differ from
    ''' the service's new units while a refresh runs.
    ''' </summary>
    Protected CurrentSlabLinearUnit As MeasurementUnit(Of Linear) = Nothing

    ''' <summary>
    ''' 当前线荷载测量单位
    ''' </summary>
    ''' <remarks></remarks>
    Protected CurrentLineloadUnit As MeasurementUnit(Of Lineload) = Nothing

    ''' <summary>
    ''' 当前线弯矩测量单位
    ''' </summary>
    ''' <remarks></remarks>
    Protected CurrentLineMomentUnit As MeasurementUnit(Of LineMoment) = Nothing

    ''' <summary>
    ''' 当前节点荷载测量单位
    ''' </summary>
    ''' <remarks></remarks>
    Protected CurrentPointloadUnit As MeasurementUnit(Of Pointload) = Nothing

    ''' <summary>
    ''' 当前节点弯矩测量单位
    ''' </summary>
    ''' <remarks></remarks>
    Protected CurrentPointMomentUnit As MeasurementUnit(Of PointMoment) = Nothing

    ''' <summary>
    ''' 当前压力测量单位
    ''' </summary>
    ''' <remarks></remarks>
    Protected CurrentDistributedloadUnit As MeasurementUnit(Of Distributedload) = Nothing

    ''' <summary>
    ''' Is True only while derived forms convert fields after a unit change, so their code can skip
    ''' reloading the view.
    ''' </summary>
    Protected DoNotRefresh As Boolean = False

#End Region '-------------- Properties-End ---------------------------

    Protected ViewController As IViewController = Nothing
    Protected WorkPlaceManager As IWorkPlace = Nothing

    ''' <summary>
    ''' 验证管理器
    ''' </summary>
    ''' <remarks></remarks>
    Protected ValidatingManager As IValidatingManager

    Protected TVName As ITVName

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            ViewController = ApplicationServices.getSingletonService(Of IViewController)()
        Catch ex As Exception
            ' Without a controller the constructor stops here, so no units are copied and no
            ' handlers are added.
            Exit Sub
        End Try

        ' Uses the same controller object as the workplace manager.
        WorkPlaceManager = ViewController

        '注册事件，以实现单位转换后自动更新界面上的文本框取值
        locAppMeasureUnit = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IMeasureUnitService)), IHitMeasurementService)
        If Not locAppMeasureUnit Is Nothing Then
            AddHandler locAppMeasureUnit.MeasureUnitChanged, AddressOf locAppMeasureUnit_MeasureUnitChanged
            SetCurrentUnits()
        End If

        '注册事件
        TVName = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(ITVName)), ITVName)
        If Not TVName Is Nothing Then
            AddHandler TVName.PropertyChanged, AddressOf TVName_PropertyChanged
        End If

    End Sub

    ''' <summary>
    ''' Calls the derived refresh before SetCurrentUnits, so overrides can still read the old units
    ''' from the Current* fields and the new ones from the service.
    ''' </summary>
    Private Sub locAppMeasureUnit_MeasureUnitChanged(ByVal sender As Object, ByVal e As EventArgs)
        'NOTE: 此处阻止重复调入界面，单位转换后无需调入界面
        If CurrentMainLinearUnit Is Nothing Or CurrentSlabLinearUnit Is Nothing Then Exit Sub
        DoNotRefresh = True
        RefreshMearsureUnits()
        SetCurrentUnits()
        DoNotRefresh = False

    End Sub

    Private Sub TVName_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' Only a change to the "Values" property calls the derived hook.
        If e.PropertyName = "Values" Then
            RefreshTVName()
        End If
    End Sub

    ''' <summary>
    ''' Removes both handlers so the shared services no longer hold this form after it is disposed.
    ''' </summary>
    Private Sub frmViewBase_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If Not locAppMeasureUnit Is Nothing Then
            RemoveHandler locAppMeasureUnit.MeasureUnitChanged, AddressOf locAppMeasureUnit_MeasureUnitChanged
        End If
        If Not TVName Is Nothing Then
            RemoveHandler TVName.PropertyChanged, AddressOf TVName_PropertyChanged
        End If
    End Sub

    ''' <summary>
    ''' Empty hook for derived forms to reload displayed names.
    ''' </summary>
    Protected Overridable Sub RefreshTVName()

    End Sub

    ''' <summary>
    ''' Empty hook where derived forms convert their fields, usually through the ControlRefresh
    ''' helpers.
    ''' </summary>
    Protected Overridable Sub RefreshMearsureUnits()

    End Sub

    ''' <summary>
    ''' Assumes the service is not Nothing; both callers ensure it is set.
    ''' </summary>
    Private Sub SetCurrentUnits()
        CurrentMainLinearUnit = locAppMeasureUnit.MainLinearUnit
        CurrentSlabLinearUnit = locAppMeasureUnit.SlabLinearUnit
        CurrentLineloadUnit = locAppMeasureUnit.LineloadUnit
        CurrentLineMomentUnit = locAppMeasureUnit.LineMomentUnit
        CurrentPointloadUnit = locAppMeasureUnit.PointloadUnit
        CurrentPointMomentUnit = locAppMeasureUnit.PointMomentUnit
        CurrentDistributedloadUnit = locAppMeasureUnit.DistributedloadUnit
    End Sub

    Protected Sub ControlRefreshLinealUnit(ByVal label As IndexLabel, ByVal numTextBox As NumEditNL, ByVal currentUnit As MeasurementUnit(Of Linear), ByVal newUnit As MeasurementUnit(Of Linear), ByVal id As EVarNameID)
        ' Converts the field's value from the old unit to the new one, then formats it for the
        ' given variable id; for example, 1500 in millimetres becomes 1.5 in metres.
        numTextBox.Text = locAppMeasureUnit.ValueToStringWithFormat(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(numTextBox.Value, currentUnit, newUnit), id)
        label.TextMeasure = String.Format("[{0}]", newUnit.Symbol)
    End Sub

    ''' <summary>
    ''' Generic form of the linear helper, for any measurement kind such as line loads or moments.
    ''' </summary>
    Protected Sub ControlRefreshUnit(Of T As {MeasurementBase, New})(ByVal label As IndexLabel, ByVal numTextBox As NumEditNL, ByVal currentUnit As MeasurementUnit(Of T), ByVal newUnit As MeasurementUnit(Of T), ByVal id As EVarNameID)
        numTextBox.Text = locAppMeasureUnit.ValueToStringWithFormat(MeasurementBase(Of T, MeasurementUnit(Of T)).Convert(numTextBox.Value, currentUnit, newUnit), id)
        label.TextMeasure = String.Format("[{0}]", newUnit.Symbol)
    End Sub


End Class
