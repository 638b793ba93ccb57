' Draws a position's geometry as a 2D picture made of five parts: a plan, a cut collection,
' element details, legend details and a bearing situation. The constructor gets services from the
' provider, builds the parts on the picture's viewport, takes their first visibility from the
' visibility controller and subscribes to change events. Init clears the picture, then re-adds and
' re-initialises every part against the current position. A model change either rebuilds through
' Init or goes to the plan, cuts and bearings as a Modify call, followed by one reset and refresh.
' Visibility changes re-zoom the picture, unit and culture changes rebuild it, and Dispose
' detaches the view and removes the handlers.
Imports System.ComponentModel
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Log
Imports SellaVia.Measurement
Imports SellaVia.Services
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Project

Public Class GeoGraphic
    Implements IView
    Implements IGraphic

#Region "Variable"

    ''' <summary>
    ''' Created lazily by NewViewFEMWindow on first use of GraphicWindow or ShowWindow, and replaced
    ''' when showing it throws.
    ''' </summary>
    Private ViewEditWindow As frmViewEdit = Nothing

    Private _Printer As New SellaVia.Print_PHYSICAL
    Private _Vp2D As New vp_Viewport
    ''' <summary>
    ''' The picture is built over _Vp2D, so the converters and ZoomAll set on _Vp2D act on the view
    ''' that the parts draw into.
    ''' </summary>
    Private _Picture As New vp_Picture(_Vp2D)

    Private _Plan As GeoPlan
    Private _CutCollection As GeoCutCollection
    Private _ElementDetails As ElementDetails
    Private _LegendDetails As LegendDetails
    Private _BearingSituation As BearingCollection

    ''' <summary>
    ''' Stays Nothing until an "IModel" change or InitPrinting takes the model from the view
    ''' controller; the parts' Init receive it as it is.
    ''' </summary>
    Private _locPosition As HIT.Project.HitPosition = Nothing
    Private _ViewController As IViewController

    Private _MeasurementController As Hit2DMeasurementController
    Private _CurrentLinearUnit As MeasurementUnit(Of Linear)

    Private locAppMeasureUnit As IHitMeasurementService

    ''' <summary>
    ''' Numeric format for labels, taken from the measurement service for the current unit and
    ''' replaced whenever the unit changes.
    ''' </summary>
    Private linearFormat As String = ""
    Private m_LanguageService As ILanguageService

    Private _VisibilityController As Hit2DGraphicController
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' One-way binding that keeps the picture background in step with the colour proxy; it stays
    ''' Nothing when no ColorProxyController is registered, which is why Dispose checks it.
    ''' </summary>
    Private ReadOnly m_backgroundBinding As Hardcodet.Util.Dependencies.LambdaBinding


#End Region '"Variable"

#Region "Property"
    ''' <summary>
    ''' The visibility, measurement and view controllers and the measurement service are used
    ''' without a null check, so they must be registered; the colour proxy and language service are
    ''' optional.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))

        _VisibilityController = m_serviceContainer.GetService(Of Hit2DGraphicController)
        _MeasurementController = m_serviceContainer.GetService(Of Hit2DMeasurementController)

        With _Picture.Viewport
            .PrinterMeasure = vp_Viewport.eLongMeasure.eDecimeter
            .SecondaryLMeasure = vp_Viewport.eLongMeasure.eDecimeter
            .DXFLayer = "HIT"
        End With

        ' The current background is applied once before binding, so the picture has the right
        ' colour before the proxy first changes it.
        Dim pColorProxy = m_serviceContainer.GetService(Of ColorProxyController)
        If pColorProxy IsNot Nothing Then
            pColorProxy.Viewport = _Picture.Viewport
            _Picture.BackColor = pColorProxy.BackgroundColor
            m_backgroundBinding = Hardcodet.Util.Dependencies.LambdaBinding.BindOneWay(Function() pColorProxy.BackgroundColor, Function() _Picture.BackColor)
        End If

        ' The plan, cuts and bearings draw into the shared viewport and get it passed in; element
        ' and legend details receive only the provider.
        _Plan = New GeoPlan(serviceContainer, _Picture.Viewport)

        _CutCollection = New GeoCutCollection(serviceContainer, _Picture.Viewport)
        _ElementDetails = New ElementDetails(serviceContainer)
        _LegendDetails = New LegendDetails(serviceContainer)
        _BearingSituation = New BearingCollection(serviceContainer, _Picture.Viewport)

        _ViewController = m_serviceContainer.GetService(Of IViewController)
        ' Attaching makes ModelPropertyChanged receive model changes; Dispose detaches again.
        _ViewController.Attach(Me)

        locAppMeasureUnit = m_serviceContainer.GetService(Of IHitMeasurementService)

        AddHandler _VisibilityController.PropertyChanged, AddressOf VisibilityController_PropertyChanged
        AddHandler _ElementDetails.PropertyChanged, AddressOf ElementDetails_PropertyChanged
        ' Legend details share the element-details handler, so "RefreshGraphic" or "Clear" from
        ' either one repositions or re-zooms both.
        AddHandler _LegendDetails.PropertyChanged, AddressOf ElementDetails_PropertyChanged
        AddHandler _MeasurementController.PropertyChanged, AddressOf GraphicMeasurement_PropertyChanged

        ' Labels are converted from metres into _CurrentLinearUnit and formatted with linearFormat, so both
        ' are set before the first Init.
        _Vp2D.MeasurementConverter = AddressOf MeasurementConverter
        _CurrentLinearUnit = _MeasurementController.LinearUnit

        _Vp2D.FormatConverter = AddressOf FormatConverter
        linearFormat = locAppMeasureUnit.Format(_CurrentLinearUnit)

        ' Here the plan takes only PlanVisibility, while the change handler also ORs in
        ' LayingSectionVisibility.
        _Plan.Visible = _VisibilityController.PlanVisibility
        _CutCollection.Visible = _VisibilityController.CutVisibility
        _ElementDetails.Visible = _VisibilityController.ElementDetailsVisibility
        _LegendDetails.Visible = _VisibilityController.LegendDetailsVisibility
        _BearingSituation.Visible = _VisibilityController.BearingSituationVisibility

        _Vp2D.TextPortrayal = vp_Viewport.eTextPortrayal.eOverflow

        m_LanguageService = m_serviceContainer.GetService(Of ILanguageService)
        If m_LanguageService IsNot Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub

    ''' <summary>
    ''' Reading this creates the window if needed but does not show it.
    ''' </summary>
    Public ReadOnly Property GraphicWindow As Form
        Get
            If ViewEditWindow Is Nothing Then
                NewViewFEMWindow()
            End If
            Return ViewEditWindow
        End Get
    End Property

    Friend ReadOnly Property ElementDetails As ElementDetails
        Get
            Return _ElementDetails
        End Get
    End Property

#End Region '"Property"

#Region "Methods"

    Public Sub ShowWindow()
        ShowWindow(Nothing)
    End Sub

    ''' <summary>
    ''' If Show throws for any reason, a new window is built and shown once more; an exception from
    ''' that second attempt propagates. Activate then brings the window to the front.
    ''' </summary>
    Public Sub ShowWindow(owner As IWin32Window)

        If ViewEditWindow Is Nothing Then
            NewViewFEMWindow()
        End If

        Try
            If owner Is Nothing Then
                ViewEditWindow.Show()
            Else
                ViewEditWindow.Show(owner)
            End If

        Catch ex As Exception
            NewViewFEMWindow()
            If owner Is Nothing Then
                ViewEditWindow.Show()
            Else
                ViewEditWindow.Show(owner)
            End If

        End Try

        ViewEditWindow.Activate()
    End Sub

    ''' <summary>
    ''' A new model is stored and drawn in full. Geometry case, design code and height-offset
    ''' changes also rebuild, and element sorting is ignored. Any name containing both
    ''' "HitBearingCase" and "Piece" rebuilds too. All other changes reach only the plan, cuts and
    ''' bearings through Modify; element and legend details are not told.
    ''' </summary>
    Public Sub ModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        Try

            Select Case e.PropertyName
                Case "IModel"
                    _locPosition = _ViewController.Model
                    Init()

                    Exit Sub

                Case "Geomentry.GeometryCase", "GeneralStatements.DesignCode",
                     "HeightOffsetParallelToX.OffsetType", "HeightOffsetParallelToX.Width",
                     "HeightOffsetParallelToY.OffsetType", "HeightOffsetParallelToY.Width"
                    Init()

                    Exit Sub

                Case "GeneralStatements.ElementSorting"

                    Exit Sub
                Case Else

                    If e.PropertyName.Contains("HitBearingCase") AndAlso
                        e.PropertyName.Contains("Piece") Then
                        Init()

                        Exit Sub
                    End If

                    ' This check applies only to the Else branch; the named cases above call Init
                    ' even while no position is set.
                    If _locPosition Is Nothing Then
                        Exit Sub
                    End If

            End Select

            _Plan.Modify(e.PropertyName)

            _CutCollection.Modify(e.PropertyName)

            _BearingSituation.Modify(e.PropertyName)

            ' The three parts apply the change first, and then the picture is reset and the
            ' viewport redrawn once.
            Picture.Reset()
            _Picture.Viewport.Refresh()

        Catch ex As Exception
            ' Errors are logged with the current model's data XML as context and are not rethrown.
            Dim PD As IDataElementService = m_serviceContainer.GetService(Of IDataElementService)
            LogWriter.Write(ELogType.Error, ex, PD.Root.GetDataXML(CType(_ViewController.Model, HitPosition)))

        End Try
    End Sub

    ''' <summary>
    ''' Any earlier window reference is replaced; each window shares the same printer and picture,
    ''' so it shows the drawing this class maintains.
    ''' </summary>
    Private Sub NewViewFEMWindow()
        ViewEditWindow = New frmViewEdit(m_serviceContainer)

        ViewEditWindow.Printer = _Printer
        ViewEditWindow.Picture = _Picture
        ViewEditWindow.EditController = m_serviceContainer.GetService(Of HIT2DEditController)
    End Sub

    ''' <summary>
    ''' The picture is emptied, then each part is added before its own Init runs. Plan, cuts and
    ''' bearings get the current position, and the two detail parts take none. Errors are logged,
    ''' not rethrown.
    ''' </summary>
    Public Sub Init() Implements IGraphic.Init
        Try

            _Picture.Clear()

            _Picture.Add(_Plan)
            _Plan.Init(_locPosition)

            _Picture.Add(_CutCollection)
            _CutCollection.Init(_locPosition)

            _Picture.Add(_ElementDetails)
            _ElementDetails.Init()

            _Picture.Add(_LegendDetails)
            _LegendDetails.Init()

            _Picture.Add(_BearingSituation)
            _BearingSituation.Init(_locPosition)

            _Picture.Reset()
            _Picture.Viewport.Refresh()

        Catch ex As Exception
            Dim PD As IDataElementService = m_serviceContainer.GetService(Of IDataElementService)
            LogWriter.Write(ELogType.Error, ex, PD.Root.GetDataXML(_locPosition))

        End Try
    End Sub

    ''' <summary>
    ''' Always re-reads the model and rebuilds first. "Geometry" then lets the cuts prepare for
    ''' printing. "Elements" regenerates the laying sections and forces the legend visible, whatever
    ''' the visibility controller holds. Any other value only rebuilds.
    ''' </summary>
    Public Sub InitPrinting(specification As String) Implements IGraphic.InitPrinting
        _locPosition = _ViewController.Model

        Init()

        If specification = "Geometry" Then

            _CutCollection.InitPrinting(specification)

        End If

        If specification = "Elements" Then

            _Plan.LayingSections.CreateNewGraphic()

            _LegendDetails.Visible = True
            _LegendDetails.RefreshGraphic()
        End If


    End Sub

    Public ReadOnly Property Picture As vp_Picture
        Get
            Return _Picture
        End Get
    End Property

#Region "VisibilityController"


    ''' <summary>
    ''' The setter moves the subscription from the old controller to the new one, so only the
    ''' current controller is listened to; Dispose removes the handler from whichever is current.
    ''' </summary>
    Public Property VisibilityController As Hit2DGraphicController
        Get
            Return _VisibilityController
        End Get
        Set(value As Hit2DGraphicController)
            If _VisibilityController IsNot Nothing Then
                RemoveHandler _VisibilityController.PropertyChanged, AddressOf VisibilityController_PropertyChanged
            End If
            _VisibilityController = value
            If _VisibilityController IsNot Nothing Then
                AddHandler _VisibilityController.PropertyChanged, AddressOf VisibilityController_PropertyChanged
            End If
        End Set
    End Property

    ''' <summary>
    ''' The plan shows when either plan or laying-section visibility is set; cuts with bearings and
    ''' element with legend details are updated as pairs. Every notification, matched or not, ends
    ''' with a reset and zoom-to-fit.
    ''' </summary>
    Private Sub VisibilityController_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case "PlanVisibility"
                _Plan.Visible = _VisibilityController.PlanVisibility Or _VisibilityController.LayingSectionVisibility

            Case "LayingSectionVisibility"
                _Plan.LayingSections.LayingSectionColorOnly = _VisibilityController.LayingSectionVisibility
                _Plan.Visible = _VisibilityController.PlanVisibility Or _VisibilityController.LayingSectionVisibility

            Case "DetailGraphicVisibility"
                _Plan.LayingSections.ShowDetailElement = _VisibilityController.DetailGraphicVisibility

            Case "CutVisibility", "BearingSituationVisibility"
                _CutCollection.Visible = _VisibilityController.CutVisibility
                _BearingSituation.Visible = _VisibilityController.BearingSituationVisibility

            Case "ElementDetailsVisibility", "LegendDetailsVisibility"
                _ElementDetails.Visible = _VisibilityController.ElementDetailsVisibility
                _LegendDetails.Visible = _VisibilityController.LegendDetailsVisibility

        End Select

        _Picture.Reset()
        _Vp2D.ZoomAll()
    End Sub

#End Region '"VisibilityController"

    ''' <summary>
    ''' Moves both detail blocks so that their Y+Height edge lies 0.5 below the lowest Y of the
    ''' visible plan and cuts. Example: plan Y = -3, cut Y = -5, so the top is -5; details at Y = 2,
    ''' H = 4 move by -(6 + 5) - 0.5 = -11.5, leaving their edge at -5.5.
    ''' </summary>
    Private Sub ElementDetails_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Try
            Select Case e.PropertyName

                Case "RefreshGraphic"
                    Picture.Reset()

                    ' Starts at 0, so if neither part is visible, or their Y is above 0, the
                    ' blocks are placed against 0.
                    Dim loc_VerticalTop As Double = 0

                    If _Plan.Visible Then
                        loc_VerticalTop = _Plan.Bounds.Y
                    End If

                    If _CutCollection.Visible Then
                        loc_VerticalTop = Math.Min(loc_VerticalTop, _CutCollection.Bounds.Y)
                    End If

                    _ElementDetails.Move(0, -(_ElementDetails.Bounds.Y + _ElementDetails.Bounds.Height - loc_VerticalTop) - 0.5)
                    _LegendDetails.Move(0, -(_LegendDetails.Bounds.Y + _LegendDetails.Bounds.Height - loc_VerticalTop) - 0.5)

                    Picture.Reset()
                    _Vp2D.ZoomAll()

                ' A clear only re-zooms; any other name is ignored.
                Case "Clear"
                    Picture.Reset()
                    _Vp2D.ZoomAll()

                Case Else
                    Exit Sub
            End Select

        Catch ex As Exception
            Dim PD As IDataElementService = m_serviceContainer.GetService(Of IDataElementService)
            LogWriter.Write(ELogType.Error, ex, PD.Root.GetDataXML(_locPosition))

        End Try
    End Sub

    ''' <summary>
    ''' Any property of the measurement controller triggers this. The unit, its symbol and the
    ''' format are updated before Init, so the rebuilt labels use the new unit.
    ''' </summary>
    Private Sub GraphicMeasurement_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)

        _CurrentLinearUnit = _MeasurementController.LinearUnit
        _Picture.Viewport.SecondaryLMeasure_Str = _CurrentLinearUnit.Symbol
        linearFormat = locAppMeasureUnit.Format(_CurrentLinearUnit)

        Init()

    End Sub

    ''' <summary>
    ''' Takes metre values to the current unit; for example, 2.5 m with centimetres selected gives
    ''' 250.
    ''' </summary>
    Private Function MeasurementConverter(value As Double) As Double
        Return MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(value, Linear.m, _CurrentLinearUnit)

    End Function

    ''' <summary>
    ''' Formats with the current culture, which is why a culture change rebuilds the picture through
    ''' Init.
    ''' </summary>
    Private Function FormatConverter(value As Double) As String
        Return value.ToString(linearFormat)
    End Function

    Public Sub Clear()
        _Picture.Clear()
    End Sub

    ''' <summary>
    ''' Clears the drawing, detaches from the view controller and unsubscribes each handler added in
    ''' the constructor; the optional background binding is disposed only if it was created.
    ''' </summary>
    Public Sub Dispose() Implements IGraphic.Dispose
        Clear()
        _ViewController.Detach(Me)
        RemoveHandler _VisibilityController.PropertyChanged, AddressOf VisibilityController_PropertyChanged
        RemoveHandler _ElementDetails.PropertyChanged, AddressOf ElementDetails_PropertyChanged
        RemoveHandler _LegendDetails.PropertyChanged, AddressOf ElementDetails_PropertyChanged
        RemoveHandler _MeasurementController.PropertyChanged, AddressOf GraphicMeasurement_PropertyChanged
        If m_LanguageService IsNot Nothing Then
            RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
        If m_backgroundBinding IsNot Nothing Then
            m_backgroundBinding.Dispose()
        End If
    End Sub

#End Region '"Methods"

#Region "I18n"

    ''' <summary>
    ''' Rebuilds so that text and number formats follow the new culture.
    ''' </summary>
    Private Sub CultureChanged(sender As Object, e As EventArgs)
        Init()
    End Sub

#End Region '"I18n"
End Class
