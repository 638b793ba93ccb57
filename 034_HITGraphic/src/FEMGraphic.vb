' Builds and maintains a 3D drawing of the calculated finite element slab: the mesh, the bearings
' with their reaction values, the loads of the selected load case, and the deformed shape. The
' constructor subscribes to the calculation service and the controllers. A Calculated event runs
' CreateNewGraphic, which calls Init, adds the mesh and then runs SetBearing, SetLoads and
' SetDeformation in that order. Changes on the reaction controller clear and rerun only those last
' three steps, while measurement and visibility changes only adjust the existing sub-graphics and
' refresh. State comes from the FiniteElemente and FemBearingList singletons, and SetBearing
' writes _CurrentUnit and _CurrentPointUnit for AddBearing to read.
Imports System.ComponentModel
Imports System.Drawing
Imports SellaVia.Common
Imports SellaVia.ViewGraphic
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports FentaVan.Extensions
Imports SellaVia.Services
Imports SellaVia.Log

''' <summary>
''' Implements IGraphic through Init, InitPrinting and Dispose; everything else is driven by the
''' events subscribed in the constructor.
''' </summary>
Public Class FEMGraphic
    Implements IGraphic

    ''' <summary>
    ''' Singleton reference taken when the object is created; every mesh, load and deflection read
    ''' goes through it or through FiniteElemente.GetInstance.
    ''' </summary>
    Private FEM As FiniteElemente = FiniteElemente.GetInstance
    Private Shared locMutex As New System.Threading.Mutex
    Private Shared locFEMGraphic As FEMGraphic
    ''' <summary>
    ''' Stays Nothing until GraphicWindow or ShowWindow first needs a window; NewViewFEMWindow
    ''' replaces it.
    ''' </summary>
    Private ViewFEMWindow As ViewFEM = Nothing

    ''' <summary>
    ''' _Vp3D is handed to _Picture, so the projection, rotations and rotation centre set on _Vp3D
    ''' decide how the picture's contents are viewed.
    ''' </summary>
    Private _Vp3D As New vp_Viewport3D
    Private _Picture As New vp_Picture(_Vp3D)

    ''' <summary>
    ''' Created once in the constructor and then cleared and refilled on each rebuild, never
    ''' replaced, so handlers can keep using the same sub-graphics.
    ''' </summary>
    Private _Slab As FEMSlabGraphic
    Private _Printer As New SellaVia.Print_PHYSICAL

    Private _ReactionController As FemReactionController 'Lastfälle Auswahl
    Private _MeasurementController As FemMeasurementController
    Private _VisibilityController As FemVisibilityController
    ''' <summary>
    ''' Passed as the height argument to every load SetValue call in SetLoads.
    ''' </summary>
    Private Const _LoadHeight As Double = 0.3
    ''' <summary>
    ''' SetBearing writes this field and _CurrentPointUnit, and AddBearing reads them. Bearings with
    ''' a single entry use the point unit, and bearings with several entries use this one. If
    ''' SetBearing's Select matches no case, both fields keep their previous value, which is Nothing
    ''' on the first run.
    ''' </summary>
    Private _CurrentUnit As MeasurementUnit
    Private _CurrentPointUnit As MeasurementUnit
    Private _LoadTextFillColor As Color = System.Drawing.Color.White

    ''' <summary>
    ''' Kept for creating windows lazily, for fetching the logging services on failure and for
    ''' detaching from ICalculation in Dispose.
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider

    ''' <summary>
    ''' ThrowIfNull rejects a missing container, but the three controllers may come back as Nothing.
    ''' Clear, Init and SetBearing use _ReactionController without a null check, so a reaction
    ''' controller is expected to be registered.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        _MeasurementController = serviceContainer.GetService(Of FemMeasurementController)
        _VisibilityController = serviceContainer.GetService(Of FemVisibilityController)
        _ReactionController = serviceContainer.GetService(Of FemReactionController)
        Dim _calculation = m_serviceContainer.GetService(Of ICalculation)

        ' The slab draws into the picture's viewport and reads display units from the measurement
        ' controller.
        _Slab = New FEMSlabGraphic(_Picture.Viewport, _MeasurementController)
        ' The reaction handler is attached only when ICalculation exists. Without that service,
        ' neither a calculation nor a change of reaction selection redraws anything.
        If _calculation IsNot Nothing Then
            AddHandler _calculation.Cleared, AddressOf Calculation_Cleared
            AddHandler _calculation.Calculated, AddressOf HITFEM_IsCalculated
            AddHandler _ReactionController.PropertyChanged, AddressOf ReactionController_PropertyChanged
        End If
        If _MeasurementController IsNot Nothing Then
            AddHandler _MeasurementController.PropertyChanged, AddressOf MeasurementController_PropertyChanged
        End If
        If _VisibilityController IsNot Nothing Then
            AddHandler _VisibilityController.PropertyChanged, AddressOf VisibilityController_PropertyChanged
        End If
        ' Printing and the secondary length measure use metres, and DXF output goes to the layer
        ' named here.
        _Picture.Viewport.PrinterMeasure = vp_Viewport.eLongMeasure.m
        _Picture.Viewport.SecondaryLMeasure = vp_Viewport.eLongMeasure.m
        _Picture.Viewport.DXFLayer = "HIT"
        ' These set the starting view: the projection, then a rotation of -60 about X followed by
        ' 40 about Z. The rotation centre is set later from the mesh extents in CreateNewGraphic.
        _Vp3D.Projection.prstc_pt(0, 0, 20, 0, 0, 0)
        _Vp3D.Rot3D.RotX(-60)
        _Vp3D.Rot3D.RotZ(40)
    End Sub
    Public ReadOnly Property Picture() As vp_Picture
        Get
            Return _Picture
        End Get
    End Property
    Public ReadOnly Property ReactionAdapter() As FemReactionController
        Get
            Return _ReactionController
        End Get
    End Property
    Friend ReadOnly Property Slab() As FEMSlabGraphic
        Get
            Return _Slab
        End Get
    End Property
    ''' <summary>
    ''' The first access creates the window; later accesses return the same form, which shares
    ''' _Printer and _Picture.
    ''' </summary>
    Public ReadOnly Property GraphicWindow() As System.Windows.Forms.Form
        Get
            If ViewFEMWindow Is Nothing Then
                Call NewViewFEMWindow()
            End If
            Return ViewFEMWindow
        End Get
    End Property
    Public Sub ShowWindow()
        Call ShowWindow(Nothing)
    End Sub
    ''' <summary>
    ''' If Show throws, for example on a form that was already disposed after closing, a fresh
    ''' window is built and shown once more. A second failure propagates to the caller. Activate
    ''' then brings the window to the front even if it was already open.
    ''' </summary>
    Public Sub ShowWindow(ByVal owner As System.Windows.Forms.IWin32Window)
        If ViewFEMWindow Is Nothing Then
            Call NewViewFEMWindow()
        End If
        Try
            If owner Is Nothing Then
                ViewFEMWindow.Show()
            Else
                ViewFEMWindow.Show(owner)
            End If
        Catch ex As Exception
            NewViewFEMWindow()
            If owner Is Nothing Then
                ViewFEMWindow.Show()
            Else
                ViewFEMWindow.Show(owner)
            End If
        End Try
        ViewFEMWindow.Activate()
    End Sub
    ''' <summary>
    ''' Passes the given Graphics straight to the load sub-graphic; it does nothing before _Slab
    ''' exists.
    ''' </summary>
    Public Sub CollisionTest(ByVal g As Drawing.Graphics)
        If _Slab IsNot Nothing Then
            _Slab.Loads.CollisionTest(g)
        End If
    End Sub
    ''' <summary>
    ''' Each new window gets the same printer and picture instances, so recreating the form keeps
    ''' the current drawing.
    ''' </summary>
    Private Sub NewViewFEMWindow()
        ViewFEMWindow = New ViewFEM(m_serviceContainer)
        ViewFEMWindow.Printer = _Printer
        ViewFEMWindow.Picture = _Picture
    End Sub
    ''' <summary>
    ''' Runs on the calculation's Cleared event and in Dispose: it empties the picture and resets
    ''' the reaction controller's state.
    ''' </summary>
    Private Sub Clear()
        _Picture.Clear()
        _ReactionController.Clear()
    End Sub
    Private Sub Calculation_Cleared(ByVal sender As Object, ByVal e As EventArgs)
        Clear()
    End Sub
    Private Sub HITFEM_IsCalculated(ByVal sender As Object, ByVal e As EventArgs)
        Call CreateNewGraphic()
    End Sub
    ''' <summary>
    ''' Performs a full rebuild. Init clears the picture and re-adds the slab before anything is
    ''' drawn. With no FEM.Knoten entries it stops right after Init and leaves an empty slab. The
    ''' rotation centre is the midpoint between the first and last FEM.Knoten entries; for example,
    ''' (0,0) and (6,4) give (3,2,0). Any exception is logged together with the XML of the current
    ''' HitPosition model, and the picture may then be only partly built.
    ''' </summary>
    Private Sub CreateNewGraphic()
        Try
            'Graphik initialisieren
            Call Init()

            If FEM.nK = 0 Then Exit Sub
            'Aktuelles FEM-System anzeigen
            Dim Notes As FENotesGraphic = _Slab.Notes
            ' FEM.Knoten is read from index 1 to FEM.nK, and each index k doubles as the label
            ' passed to Notes.Add.
            For k As Integer = 1 To FEM.nK
                Call Notes.Add(k, FEM.Knoten(k).X, FEM.Knoten(k).Y)
            Next
            Dim FElements As FElementsGraphic = _Slab.FElements
            Dim nr As Integer = 0
            ' FEM.Element is also read from index 1, so nr always equals i. Each element's four
            ' corners are looked up through in_, jn, kn and ln in FEM.Knoten, with z left at 0 for
            ' the undeformed mesh.
            For i As Integer = 1 To FEM.nE
                nr += 1
                Dim e As FiniteElemente.ElementType = FEM.Element(i)
                Dim pti11 As New vp_Point(FEM.Knoten(e.in_).X, FEM.Knoten(e.in_).Y)
                Dim pti12 As New vp_Point(FEM.Knoten(e.jn).X, FEM.Knoten(e.jn).Y)
                Dim pti21 As New vp_Point(FEM.Knoten(e.kn).X, FEM.Knoten(e.kn).Y)
                Dim pti22 As New vp_Point(FEM.Knoten(e.ln).X, FEM.Knoten(e.ln).Y)
                FElements.Add(nr, pti11, pti12, pti21, pti22)
            Next
            'Flächentragwerk zentrieren
            _Vp3D.Rot3D.Center = New vp_Point((FEM.Knoten(FEM.nK).X + FEM.Knoten(1).X) / 2, (FEM.Knoten(FEM.nK).Y + FEM.Knoten(1).Y) / 2, 0)

            'Lagerung eintragen
            Call SetBearing()
            'Lasten eintragen
            Call SetLoads()
            'Verformungen eintragen
            Call SetDeformation()

            ' ZoomAll runs after bearings, loads and deformation have been added, so the view
            ' extent includes them.
            Picture.Viewport.ZoomAll()

        Catch ex As Exception
            Dim dataService As IDataElementService = m_serviceContainer.GetService(Of IDataElementService)()
            Dim model As HitPosition = DirectCast(DirectCast(m_serviceContainer.GetService(Of IViewController), IController).Model, HitPosition)
            LogWriter.Write(ELogType.Error, ex, dataService.Root.GetDataXML(model))
        End Try
    End Sub
    ''' <summary>
    ''' Skips fz because deflection is drawn by SetDeformation. The key is the reaction enum's name,
    ''' with "_m" appended for the LineLoad representation; for example, Mx becomes "Mx_m".
    ''' AddBearing uses that key to pick the data and the units chosen here. The TrapezoidalLoad
    ''' representation and any other representation keep the plain key and leave the unit fields
    ''' unchanged.
    ''' </summary>
    Private Sub SetBearing()
        If _ReactionController.Reaction = FemReactionController.ReactionType.fz Then Exit Sub
        Dim maxBearingValue As Double = 0
        ' One strategy instance is assigned to every bearing and evaluated once per bearing, so
        ' Result is read immediately after each Evaluated call and holds only that bearing's
        ' figures.
        Dim reactionStrategie As SellaVia.FEM.IFemSupportReactionEvaluationStategy = New SellaVia.FEM.FemMaximumPerSupport
        Dim key As String = _ReactionController.Reaction.ToString
        Select Case _ReactionController.Representation
            Case FemReactionController.RepresentationType.NodeLoad
                Select Case key
                    Case "Vz"
                        _CurrentUnit = _MeasurementController.PointloadUnit
                        _CurrentPointUnit = _MeasurementController.PointloadUnit
                    Case "Mx", "My", "M"
                        _CurrentUnit = _MeasurementController.PointMomentUnit
                        _CurrentPointUnit = _MeasurementController.PointMomentUnit
                End Select
            Case FemReactionController.RepresentationType.LineLoad
                key = key & "_m"
                Select Case key
                    Case "Vz_m"
                        _CurrentUnit = _MeasurementController.LineloadUnit
                        _CurrentPointUnit = _MeasurementController.PointloadUnit
                    Case "Mx_m", "My_m", "M_m"
                        _CurrentUnit = _MeasurementController.LineMomentUnit
                        _CurrentPointUnit = _MeasurementController.PointMomentUnit
                End Select
            Case FemReactionController.RepresentationType.TrapezoidalLoad
            Case Else
        End Select
        ' The first pass finds the largest absolute envelope value over all bearings that have
        ' combination data for the key. For example, results of (max 12, min -30) and (max 20, min
        ' -5) give 30. Every bearing graphic then receives this common MaxValue, so their sizes
        ' are comparable.
        For i As Integer = 0 To SellaVia.FEM.FemBearingList.GetInstance.Bearing.Count - 1
            Dim bearing As SellaVia.FEM.FemBearing = SellaVia.FEM.FemBearingList.GetInstance.Bearing(i)
            bearing.SupportReactionEvaluationStategy = reactionStrategie
            If bearing.CombinationValueList IsNot Nothing AndAlso bearing.CombinationValueList.ContainsKey(key) Then
                reactionStrategie.Evaluated(bearing.CombinationValueList(key).Ex)
                maxBearingValue = Math.Max(maxBearingValue, Math.Max(Math.Abs(reactionStrategie.Result.Max), Math.Abs(reactionStrategie.Result.Min)))
            End If
        Next

        ' The second pass creates a graphic for every bearing, including bearings without
        ' combination data; in LoadCases mode those read their values from the per-bearing arrays
        ' instead.
        For i As Integer = 0 To SellaVia.FEM.FemBearingList.GetInstance.Bearing.Count - 1
            Call AddBearing(i, maxBearingValue, key)
        Next
    End Sub

    ''' <summary>
    ''' Chooses the measurement type from the runtime type of unit and creates the value in that
    ''' type's base unit (m, kN, kNm, kN/m or kNm/m). The incoming value is therefore taken to be in
    ''' those units, and the unit argument only selects the type. Any other unit type, or Nothing,
    ''' returns Nothing.
    ''' </summary>
    Private Function GetUnitValue(ByVal value As Double, ByVal unit As MeasurementUnit) As MeasurementBase
        If TypeOf unit Is MeasurementUnit(Of SellaVia.Measurement.Linear) Then
            Return MeasurementBase(Of SellaVia.Measurement.Linear, MeasurementUnit(Of SellaVia.Measurement.Linear)).Create(value, SellaVia.Measurement.Linear.m)
        ElseIf TypeOf unit Is MeasurementUnit(Of SellaVia.Measurement.Pointload) Then
            Return MeasurementBase(Of SellaVia.Measurement.Pointload, MeasurementUnit(Of SellaVia.Measurement.Pointload)).Create(value, SellaVia.Measurement.Pointload.kN)
        ElseIf TypeOf unit Is MeasurementUnit(Of SellaVia.Measurement.PointMoment) Then
            Return MeasurementBase(Of SellaVia.Measurement.PointMoment, MeasurementUnit(Of SellaVia.Measurement.PointMoment)).Create(value, SellaVia.Measurement.PointMoment.kNm)
        ElseIf TypeOf unit Is MeasurementUnit(Of SellaVia.Measurement.Lineload) Then
            Return MeasurementBase(Of SellaVia.Measurement.Lineload, MeasurementUnit(Of SellaVia.Measurement.Lineload)).Create(value, SellaVia.Measurement.Lineload.kN_m)
        ElseIf TypeOf unit Is MeasurementUnit(Of SellaVia.Measurement.LineMoment) Then
            Return MeasurementBase(Of SellaVia.Measurement.LineMoment, MeasurementUnit(Of SellaVia.Measurement.LineMoment)).Create(value, SellaVia.Measurement.LineMoment.kNm_m)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills one bearing graphic from the selection mode on the reaction controller. A bearing
    ''' whose Count is 1 is drawn with _CurrentPointUnit, and longer bearings with _CurrentUnit.
    ''' Under "Vz_m", for example, a three-entry bearing shows kN/m values while a single-entry
    ''' bearing shows kN.
    ''' </summary>
    Private Sub AddBearing(ByVal index As Integer, ByVal max As Double, ByVal loadKey As String)
        Dim bearing As SellaVia.FEM.FemBearing = SellaVia.FEM.FemBearingList.GetInstance.Bearing(index)
        Dim bearingGraph As FEMBearingGraphic = _Slab.Bearing.GetNewBearing
        bearingGraph.MaxValue = max
        Dim kn As FiniteElemente.KnotenType
        Select Case _ReactionController.Selection
            Case FemReactionController.SelectionType.LoadCases
                ' The per-bearing arrays are indexed (load case, entry), both starting at 1. A key
                ' not listed here leaves que as Nothing.
                Dim que As Double(,) = Nothing
                Select Case loadKey
                    Case "Vz"
                        que = bearing.Vz
                    Case "Mx"
                        que = bearing.MX
                    Case "My"
                        que = bearing.MY
                    Case "M"
                        que = bearing.M
                    Case "Vz_m"
                        que = bearing.Vz_m
                    Case "Mx_m"
                        que = bearing.MX_m
                    Case "My_m"
                        que = bearing.MY_m
                    Case "M_m"
                        que = bearing.M_m
                End Select
                ' The controller's load case index is zero-based while the array rows start at 1,
                ' so index 0 reads row 1.
                Dim lastfall As Integer = _ReactionController.LoadCaseIndex + 1
                If bearing.Count = 1 Then
                    Dim u As Integer = 1
                    kn = FEM.Knoten(bearing.KnotenNr(u))
                    bearingGraph.AddUnitValue(kn.X, kn.Y, que(lastfall, u), GetUnitValue(que(lastfall, u), _CurrentPointUnit), _CurrentPointUnit)
                Else
                    For u As Integer = 1 To bearing.Count
                        kn = FEM.Knoten(bearing.KnotenNr(u))
                        bearingGraph.AddUnitValue(kn.X, kn.Y, que(lastfall, u), GetUnitValue(que(lastfall, u), _CurrentUnit), _CurrentUnit)
                    Next
                End If
            ' Combinations mode draws only when the bearing has data for the key; otherwise the
            ' graphic stays empty. Note entries are zero-based, so entry u is read at u - 1.
            Case FemReactionController.SelectionType.Combinations
                If bearing.CombinationValueList IsNot Nothing AndAlso bearing.CombinationValueList.ContainsKey(loadKey) Then
                    ' CombinationIndex picks the combination, which is cast to FemNoteValues so
                    ' that its per-entry Max and Min can be read.
                    Dim note As FemNoteValues = DirectCast(bearing.CombinationValueList(loadKey).Combinations.Item(_ReactionController.CombinationIndex), FemNoteValues)
                    ' The ExtremeValue setting decides between each entry's Max and its Min;
                    ' everything else matches between the two branches.
                    If _ReactionController.ExtremeValue = FemReactionController.ExtremeValueType.Max Then
                        If bearing.Count = 1 Then
                            Dim u As Integer = 1
                            kn = FEM.Knoten(bearing.KnotenNr(u))
                            bearingGraph.AddUnitValue(kn.X, kn.Y,
                                                      note.Note(u - 1).Max,
                                                      GetUnitValue(note.Note(u - 1).Max, _CurrentPointUnit), _CurrentPointUnit)
                        Else
                            For u As Integer = 1 To bearing.Count
                                kn = FEM.Knoten(bearing.KnotenNr(u))
                                bearingGraph.AddUnitValue(kn.X, kn.Y,
                                                          note.Note(u - 1).Max,
                                                          GetUnitValue(note.Note(u - 1).Max, _CurrentUnit), _CurrentUnit)
                            Next
                        End If
                    Else
                        If bearing.Count = 1 Then
                            Dim u As Integer = 1
                            kn = FEM.Knoten(bearing.KnotenNr(u))
                            bearingGraph.AddUnitValue(kn.X, kn.Y,
                                                      note.Note(u - 1).Min,
                                                      GetUnitValue(note.Note(u - 1).Min, _CurrentPointUnit), _CurrentPointUnit)
                        Else
                            For u As Integer = 1 To bearing.Count
                                kn = FEM.Knoten(bearing.KnotenNr(u))
                                bearingGraph.AddUnitValue(kn.X, kn.Y,
                                                          note.Note(u - 1).Min,
                                                          GetUnitValue(note.Note(u - 1).Min, _CurrentUnit), _CurrentUnit)
                            Next
                        End If
                    End If
                    Exit Sub
                End If

            ' Extreme mode reads the envelope Ex, the same data that set the common MaxValue in
            ' SetBearing.
            Case FemReactionController.SelectionType.Extreme
                If bearing.CombinationValueList IsNot Nothing AndAlso bearing.CombinationValueList.ContainsKey(loadKey) Then
                    Dim combiValue As FemCombinationValues = bearing.CombinationValueList(loadKey)
                    If _ReactionController.ExtremeValue = FemReactionController.ExtremeValueType.Max Then
                        If bearing.Count = 1 Then
                            Dim u As Integer = 1
                            kn = FEM.Knoten(bearing.KnotenNr(u))
                            bearingGraph.AddUnitValue(kn.X, kn.Y, combiValue.Ex.Note(u - 1).Max,
                                                      GetUnitValue(combiValue.Ex.Note(u - 1).Max, _CurrentPointUnit), _CurrentPointUnit)
                        Else
                            For u As Integer = 1 To bearing.Count
                                kn = FEM.Knoten(bearing.KnotenNr(u))
                                bearingGraph.AddUnitValue(kn.X, kn.Y, combiValue.Ex.Note(u - 1).Max,
                                                      GetUnitValue(combiValue.Ex.Note(u - 1).Max, _CurrentUnit), _CurrentUnit)
                            Next
                        End If

                    Else
                        If bearing.Count = 1 Then
                            Dim u As Integer = 1
                            kn = FEM.Knoten(bearing.KnotenNr(u))
                            bearingGraph.AddUnitValue(kn.X, kn.Y, combiValue.Ex.Note(u - 1).Min,
                                                      GetUnitValue(combiValue.Ex.Note(u - 1).Min, _CurrentPointUnit), _CurrentPointUnit)
                        Else
                            For u As Integer = 1 To bearing.Count
                                kn = FEM.Knoten(bearing.KnotenNr(u))
                                bearingGraph.AddUnitValue(kn.X, kn.Y, combiValue.Ex.Note(u - 1).Min,
                                                      GetUnitValue(combiValue.Ex.Note(u - 1).Min, _CurrentUnit), _CurrentUnit)
                            Next
                        End If
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Loads are drawn only in LoadCases mode, and only loads whose LoadCase equals the zero-based
    ''' controller index plus one. Geometry is scaled against FEM.AbsMaxLoadValue, while the label
    ''' converts the stored base-unit value into the application's display unit and appends that
    ''' unit's symbol.
    ''' </summary>
    Private Sub SetLoads()
        If _ReactionController.Selection <> FemReactionController.SelectionType.LoadCases Then Exit Sub

        Dim lc As Integer = _ReactionController.LoadCaseIndex + 1
        Dim loadlist As List(Of FemLoad) = FEM.FemLoadList
        For i As Integer = 0 To loadlist.Count - 1

            'Kontrolle der aktuell berechneten Lastfälle
            If loadlist(i).LoadCase <> lc Then Continue For

            ' The checks run in the order area, line, free line, note, polygon; a load matching
            ' none of them is skipped without drawing.
            If TypeOf (loadlist(i)) Is AreaFemLoad Then
                'Lasten auf eine Fläche
                Dim load As AreaFemLoad = DirectCast(loadlist(i), AreaFemLoad)
                Dim loadGraph As FEMLoads.DistributedLoad = _Slab.Loads.GetNewDistributeLoad
                ' Converts PF from kN/m2 into the current distributed-load display unit, formats
                ' it, and follows it with the unit symbol.
                Dim text As String = String.Format("{0} {1}", _
                                                   _MeasurementController.AppMeasureUnit. _
                                                   ValueToStringWithFormat(MeasurementBase(Of Distributedload, MeasurementUnit(Of Distributedload)). _
                                                                           Convert(load.PF, Distributedload.kN_m2, _MeasurementController.AppMeasureUnit.DistributedloadUnit), EVarNameID.Distributedload), _
                                                   _MeasurementController.AppMeasureUnit.DistributedloadUnit.Symbol)
                loadGraph.SetValue(load.PF, load.Punkt, _LoadHeight, FEM.AbsMaxLoadValue, text)
                loadGraph.Text.Font = Picture.Viewport.Font
                loadGraph.Text.FillColor = _LoadTextFillColor

            ElseIf TypeOf (loadlist(i)) Is LineFemLoad Then
                'Lasten auf eine Linie
                Dim load As LineFemLoad = DirectCast(loadlist(i), LineFemLoad)
                Dim loadGraph As FEMLoads.LineLoad = _Slab.Loads.GetNewLineLoad
                ' A line load counts as a plain pressure load when both moment components are
                ' below 0.0001 in magnitude; otherwise it is drawn in orange as a line moment.
                If Math.Abs(load.mtx) < 0.0001 And Math.Abs(load.mty) < 0.0001 Then
                    'Linienlast
                    loadGraph.LineColor = Color.DarkBlue
                    loadGraph.SetLineWidth(2, 0.4)
                    Dim text As String = String.Format("{0} {1}", _MeasurementController.AppMeasureUnit. _
                                                        ValueToStringWithFormat(MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).Convert(load.PL, Lineload.kN_m, _MeasurementController.AppMeasureUnit.LineloadUnit), EVarNameID.Lineload), _
                                                        _MeasurementController.AppMeasureUnit.LineloadUnit.Symbol)
                    loadGraph.SetValue(load.PL, New PointF(CSng(load.xA), CSng(load.yA)), New PointF(CSng(load.xE), CSng(load.yE)), _LoadHeight, FEM.AbsMaxLoadValue, text, LoadType.pressure)
                Else
                    'Linienmoment
                    loadGraph.LineColor = Color.DarkOrange
                    loadGraph.SetLineWidth(2, 0.4)
                    ' When both moment components are nonzero, only mtx is drawn. For example, mtx
                    ' 0 and mty 2.5 shows 2.5, while mtx 1 and mty 2.5 shows only 1.
                    If Math.Abs(load.mtx) >= 0.0001 Then
                        Dim text As String = String.Format("{0} {1}", _MeasurementController.AppMeasureUnit. _
                                                            ValueToStringWithFormat(MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).Convert(load.mtx, LineMoment.kNm_m, _MeasurementController.AppMeasureUnit.LineMomentUnit), EVarNameID.LineMoment), _
                                                            _MeasurementController.AppMeasureUnit.LineMomentUnit.Symbol)
                        loadGraph.SetValue(load.mtx, New PointF(CSng(load.xA), CSng(load.yA)), New PointF(CSng(load.xE), CSng(load.yE)), _LoadHeight, FEM.AbsMaxLoadValue, text, LoadType.moment)
                    Else
                        Dim text As String = String.Format("{0} {1}", _MeasurementController.AppMeasureUnit. _
                                                            ValueToStringWithFormat(MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).Convert(load.mty, LineMoment.kNm_m, _MeasurementController.AppMeasureUnit.LineMomentUnit), EVarNameID.LineMoment), _
                                                            _MeasurementController.AppMeasureUnit.LineMomentUnit.Symbol)
                        loadGraph.SetValue(load.mty, New PointF(CSng(load.xA), CSng(load.yA)), New PointF(CSng(load.xE), CSng(load.yE)), _LoadHeight, FEM.AbsMaxLoadValue, text, LoadType.moment)
                    End If
                End If
                loadGraph.Text.Font = Picture.Viewport.Font
                loadGraph.Text.FillColor = _LoadTextFillColor
            ElseIf TypeOf (loadlist(i)) Is FreeLineFemLoad Then
                'Freie Linienlast
                Dim load As FreeLineFemLoad = DirectCast(loadlist(i), FreeLineFemLoad)
                Dim loadGraph As FEMLoads.LineLoad = _Slab.Loads.GetNewLineLoad
                'Linienlast
                loadGraph.LineColor = Color.DarkBlue
                loadGraph.SetLineWidth(2, 0.4)
                ' Formats q like a line load, but under the Lineload_q variable id, so it may be
                ' formatted differently from PL above.
                Dim text As String = String.Format("{0} {1}", _MeasurementController.AppMeasureUnit. _
                                                   ValueToStringWithFormat(MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).Convert(load.q, Lineload.kN_m, _MeasurementController.AppMeasureUnit.LineloadUnit), EVarNameID.Lineload_q), _
                                                   _MeasurementController.AppMeasureUnit.LineloadUnit.Symbol)
                loadGraph.SetValue(load.q, New PointF(CSng(load.xA), CSng(load.yA)), New PointF(CSng(load.xE), CSng(load.yE)), _LoadHeight, FEM.AbsMaxLoadValue, text, LoadType.pressure)
                loadGraph.Text.Font = Picture.Viewport.Font
                loadGraph.Text.FillColor = _LoadTextFillColor

            ElseIf TypeOf (loadlist(i)) Is NoteFemLoad Then
                Throw New Exception("Darstellung der FEM-Knotenlast noch nicht implementiert!")

            ElseIf TypeOf (loadlist(i)) Is PolygonFemLoad Then
                'Lasten auf eine freie Fläche
                Dim load As PolygonFemLoad = DirectCast(loadlist(i), PolygonFemLoad)
                Dim loadGraph As FEMLoads.DistributedLoad = _Slab.Loads.GetNewDistributeLoad
                Dim text As String = String.Format("{0} {1}",
                                                   _MeasurementController.AppMeasureUnit. _
                                                   ValueToStringWithFormat(MeasurementBase(Of Distributedload, MeasurementUnit(Of Distributedload)). _
                                                                           Convert(load.PF, Distributedload.kN_m2, _MeasurementController.AppMeasureUnit.DistributedloadUnit), EVarNameID.Distributedload),
                                                   _MeasurementController.AppMeasureUnit.DistributedloadUnit.Symbol)
                ' Polygon loads pass their Points list where area loads pass a single Punkt.
                loadGraph.SetValue(load.PF, load.Points, _LoadHeight, FEM.AbsMaxLoadValue, text)
                loadGraph.Text.Font = Picture.Viewport.Font
                loadGraph.Text.FillColor = _LoadTextFillColor
            End If
        Next
    End Sub
    ''' <summary>
    ''' fz is indexed (load case, node), both starting at 1, and the method returns early when no
    ''' deflections exist. Each corner's z is its deflection times scaleFactor, so the mesh is drawn
    ''' displaced. The node texts receive both the scaled height and the unscaled value in metres.
    ''' </summary>
    Private Sub LoadCaseDeformation(ByVal scaleFactor As Double)
        'Verformungen eintragen
        Dim fzValue As Double(,) = Nothing
        fzValue = FiniteElemente.GetInstance.fz

        If fzValue Is Nothing Then Exit Sub
        Dim lc As Integer = _ReactionController.LoadCaseIndex + 1
        Dim deformationGraph As FDeformationElementGraphic = _Slab.Deformation.FElements
        Dim nr As Integer = 0
        For i As Integer = 1 To FEM.nE
            nr += 1
            Dim e As FiniteElemente.ElementType = FEM.Element(i)
            Dim pti11 As New vp_Point(FEM.Knoten(e.in_).X, FEM.Knoten(e.in_).Y, fzValue(lc, e.in_) * scaleFactor)
            Dim pti12 As New vp_Point(FEM.Knoten(e.jn).X, FEM.Knoten(e.jn).Y, fzValue(lc, e.jn) * scaleFactor)
            Dim pti21 As New vp_Point(FEM.Knoten(e.kn).X, FEM.Knoten(e.kn).Y, fzValue(lc, e.kn) * scaleFactor)
            Dim pti22 As New vp_Point(FEM.Knoten(e.ln).X, FEM.Knoten(e.ln).Y, fzValue(lc, e.ln) * scaleFactor)
            deformationGraph.Add(nr, pti11, pti12, pti21, pti22)
        Next
        Dim valuesGraph As DeformationNodeText(Of Linear) = _Slab.Deformation.Text
        For k As Integer = 1 To FEM.nK
            Dim meas As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(fzValue(lc, k), Linear.m)
            valuesGraph.Add(FEM.Knoten(k).X, FEM.Knoten(k).Y, fzValue(lc, k) * scaleFactor, meas)
        Next
    End Sub
    ''' <summary>
    ''' Combination and envelope data are zero-based per node, so node index n is read at n - 1.
    ''' ExtremeValue selects whether every corner and text uses Max or Min, and a Nothing
    ''' combination draws nothing.
    ''' </summary>
    Private Sub LoadCaseCombinationDeformation(ByVal scaleFactor As Double, ByVal currentCombination As FemNoteValues)
        'Verformungen eintragen
        If currentCombination Is Nothing Then Exit Sub
        Dim deformationGraph As FDeformationElementGraphic = _Slab.Deformation.FElements
        Dim nr As Integer = 0
        If _ReactionController.ExtremeValue = FemReactionController.ExtremeValueType.Max Then
            For i As Integer = 1 To FEM.nE
                nr += 1
                Dim e As FiniteElemente.ElementType = FEM.Element(i)
                Dim pti11 As New vp_Point(FEM.Knoten(e.in_).X, FEM.Knoten(e.in_).Y, currentCombination.Note(e.in_ - 1).Max * scaleFactor)
                Dim pti12 As New vp_Point(FEM.Knoten(e.jn).X, FEM.Knoten(e.jn).Y, currentCombination.Note(e.jn - 1).Max * scaleFactor)
                Dim pti21 As New vp_Point(FEM.Knoten(e.kn).X, FEM.Knoten(e.kn).Y, currentCombination.Note(e.kn - 1).Max * scaleFactor)
                Dim pti22 As New vp_Point(FEM.Knoten(e.ln).X, FEM.Knoten(e.ln).Y, currentCombination.Note(e.ln - 1).Max * scaleFactor)
                deformationGraph.Add(nr, pti11, pti12, pti21, pti22)
            Next
            Dim valuesGraph As DeformationNodeText(Of Linear) = _Slab.Deformation.Text
            For k As Integer = 1 To FEM.nK
                Dim meas As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(currentCombination.Note(k - 1).Max, Linear.m)
                valuesGraph.Add(FEM.Knoten(k).X, FEM.Knoten(k).Y, currentCombination.Note(k - 1).Max * scaleFactor, meas)
            Next
        Else
            For i As Integer = 1 To FEM.nE
                nr += 1
                Dim e As FiniteElemente.ElementType = FEM.Element(i)
                Dim pti11 As New vp_Point(FEM.Knoten(e.in_).X, FEM.Knoten(e.in_).Y, currentCombination.Note(e.in_ - 1).Min * scaleFactor)
                Dim pti12 As New vp_Point(FEM.Knoten(e.jn).X, FEM.Knoten(e.jn).Y, currentCombination.Note(e.jn - 1).Min * scaleFactor)
                Dim pti21 As New vp_Point(FEM.Knoten(e.kn).X, FEM.Knoten(e.kn).Y, currentCombination.Note(e.kn - 1).Min * scaleFactor)
                Dim pti22 As New vp_Point(FEM.Knoten(e.ln).X, FEM.Knoten(e.ln).Y, currentCombination.Note(e.ln - 1).Min * scaleFactor)
                deformationGraph.Add(nr, pti11, pti12, pti21, pti22)
            Next
            Dim valuesGraph As DeformationNodeText(Of Linear) = _Slab.Deformation.Text
            For k As Integer = 1 To FEM.nK
                Dim meas As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(currentCombination.Note(k - 1).Min, Linear.m)
                valuesGraph.Add(FEM.Knoten(k).X, FEM.Knoten(k).Y, currentCombination.Note(k - 1).Min * scaleFactor, meas)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs only for fz. The scale makes the largest absolute deflection appear as a tenth of the
    ''' larger x or y extent between the first and last FEM.Knoten entries, with the sign flipped.
    ''' For example, extents of 8 and 5 with max |fz| 0.004 give -(8/10)/0.004 = -200, so 0.004 is
    ''' drawn at -0.8.
    ''' </summary>
    Private Sub SetDeformation()
        'Verformungen eintragen
        If _ReactionController.Reaction <> FemReactionController.ReactionType.fz Then Exit Sub
        If FEM.nK = 0 Then Exit Sub
        Dim maxValue As Double = Math.Max(Math.Abs(FEM.maxfz), Math.Abs(FEM.minfz))
        Dim maxLenght As Double = Math.Max(FEM.Knoten(FEM.nK).X - FEM.Knoten(1).X, FEM.Knoten(FEM.nK).Y - FEM.Knoten(1).Y)
        Dim scale As Double = -(maxLenght / 10) / maxValue
        ' Deformation.Init runs before either branch fills the deformation sub-graphics.
        _Slab.Deformation.Init()
        Select Case _ReactionController.Selection
            Case FemReactionController.SelectionType.LoadCases
                LoadCaseDeformation(scale)
            Case FemReactionController.SelectionType.Combinations
                ' Combinations mode uses the combination chosen by index, while Extreme mode uses
                ' the envelope Ex; both go through the same Max/Min drawing code.
                LoadCaseCombinationDeformation(scale, FiniteElemente.GetInstance.CombiFz.Combinations(_ReactionController.CombinationIndex))
            Case FemReactionController.SelectionType.Extreme
                LoadCaseCombinationDeformation(scale, FiniteElemente.GetInstance.CombiFz.Ex)
        End Select
    End Sub
    ''' <summary>
    ''' Does nothing before the first build, when the slab collection is still empty. It clears only
    ''' bearings, loads and deformation, keeping the mesh and nodes, then reruns the three steps in
    ''' the same order as CreateNewGraphic. Refresh without ZoomAll keeps the current view. Unlike
    ''' CreateNewGraphic, there is no catch here, so exceptions reach the controller that raised the
    ''' event.
    ''' </summary>
    Private Sub ReactionController_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If _Slab.Collection.Count = 0 Then Exit Sub
        _Slab.Bearing.Clear()
        _Slab.Loads.Clear()
        _Slab.Deformation.Clear()
        Call SetBearing()
        Call SetLoads()
        Call SetDeformation()
        Picture.Viewport.Refresh()
    End Sub

    ''' <summary>
    ''' Applies the new unit to the existing graphics without rebuilding them. Line units are passed
    ''' together with their point counterpart, matching the pairs SetBearing chooses. _CurrentUnit
    ''' and _CurrentPointUnit stay unchanged until the next SetBearing.
    ''' </summary>
    Private Sub MeasurementController_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case NameOf(_MeasurementController.UnitVisible)
                _Slab.UnitVisible = _MeasurementController.UnitVisible
                _Slab.Viewport.Refresh()
            Case NameOf(_MeasurementController.DeformationUnit)
                _Slab.Deformation.Unit = _MeasurementController.DeformationUnit
                _Slab.Viewport.Refresh()
            Case NameOf(_MeasurementController.LineloadUnit)
                _Slab.Reaction.SetUnit(_MeasurementController.LineloadUnit, _MeasurementController.PointloadUnit)
                _Slab.Viewport.Refresh()
            Case NameOf(_MeasurementController.PointloadUnit)
                _Slab.Reaction.SetUnit(_MeasurementController.PointloadUnit)
                _Slab.Viewport.Refresh()
            Case NameOf(_MeasurementController.LineMomentUnit)
                _Slab.Reaction.SetUnit(_MeasurementController.LineMomentUnit, _MeasurementController.PointMomentUnit)
                _Slab.Viewport.Refresh()
            Case NameOf(_MeasurementController.PointMomentUnit)
                _Slab.Reaction.SetUnit(_MeasurementController.PointMomentUnit)
                _Slab.Viewport.Refresh()
        End Select
    End Sub


    ''' <summary>
    ''' Toggles visibility flags on the existing sub-graphics. The viewport refreshes after every
    ''' property change, including names not listed here.
    ''' </summary>
    Private Sub VisibilityController_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case NameOf(_VisibilityController.FElementVisibility)
                _Slab.FElements.Visible = _VisibilityController.FElementVisibility
            Case NameOf(_VisibilityController.FElementMarkingVisibility)
                _Slab.FElements.Text.Visible = _VisibilityController.FElementMarkingVisibility
            Case NameOf(_VisibilityController.FENodesVisibility)
                _Slab.Notes.Visible = _VisibilityController.FENodesVisibility
            Case NameOf(_VisibilityController.FENodesMarkingVisibility)
                _Slab.Notes.Text.Visible = _VisibilityController.FENodesMarkingVisibility
            Case NameOf(_VisibilityController.LoadsVisibilty)
                _Slab.Loads.Visible = _VisibilityController.LoadsVisibilty
            Case NameOf(_VisibilityController.DeformationValuesVisibilty)
                _Slab.Deformation.Text.Visible = _VisibilityController.DeformationValuesVisibilty
        End Select
        _Slab.Viewport.Refresh()
    End Sub
#Region "Private Interface"
    ''' <summary>
    ''' Clears the picture and gives the reaction controller the load case count and the combination
    ''' rule count before the slab is re-added and reinitialised. CreateNewGraphic relies on running
    ''' this first so that the mesh is drawn into a fresh slab.
    ''' </summary>
    Private Sub Init() Implements IGraphic.Init
        Call _Picture.Clear()
        _ReactionController.LoadCasesCount = FEM.maxLF
        _ReactionController.CombinationCount = SellaVia.FEM.FemBearingList.GetInstance.CombinationRules.Count
        Call _Picture.Add(Slab)
        Call _Slab.Init()
    End Sub
#End Region

#Region "Public Interface"
    ''' <summary>
    ''' Rebuilds the whole graphic for printing. Only the exact, case-sensitive specification
    ''' "Loads" hides the reaction sub-graphic.
    ''' </summary>
    Public Sub InitPrinting(ByVal specification As String) Implements IGraphic.InitPrinting
        CreateNewGraphic()
        If specification = "Loads" Then
            Me.Slab.Reaction.Visible = False
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Clears the drawing and detaches every handler under the same conditions used when attaching.
    ''' ICalculation is fetched again, so the container must return the same instance for
    ''' RemoveHandler to take effect.
    ''' </summary>
    Public Sub Dispose() Implements IGraphic.Dispose
        Clear()
        Dim _calculation = m_serviceContainer.GetService(Of ICalculation)
        If _calculation IsNot Nothing Then
            RemoveHandler _calculation.Cleared, AddressOf Calculation_Cleared
            RemoveHandler _calculation.Calculated, AddressOf HITFEM_IsCalculated
            RemoveHandler _ReactionController.PropertyChanged, AddressOf ReactionController_PropertyChanged
        End If
        If _MeasurementController IsNot Nothing Then
            RemoveHandler _MeasurementController.PropertyChanged, AddressOf MeasurementController_PropertyChanged
        End If
        If _VisibilityController IsNot Nothing Then
            RemoveHandler _VisibilityController.PropertyChanged, AddressOf VisibilityController_PropertyChanged
        End If
    End Sub
End Class
