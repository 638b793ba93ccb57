' Draws a cross-section load diagram for a slab position: line loads for self-weight, finishes,
' live load and snow are stacked upward from a start point. An edge force arrow and an edge moment
' arc are added when the direction or geometry case calls for them. Init reads the position's
' geometry and load components and calls CreateNewGraphic, which builds the elements, binds their
' colour to the shared load colour, sets maxQ and then calls ModifyGraphic. ModifyGraphic writes
' each value, label and edit permission, then Move lays out the stack and SetBounds measures it
' with the same heights and margins. Every drawn height is scaled against maxQ through getHeight,
' so maxQ must be set before any layout.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports HIT.Contract
Imports HIT.Data.Graphic.Sc.Contracts
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Math
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports System.ComponentModel
Imports FentaVan.Extensions
Imports Hardcodet.Util.Dependencies

Public Class DistributedLoadCut
    Inherits vp_PartPicture
    Implements IHITGraphic


    ''' <summary>
    ''' True when the program runs in MBControled mode; every load element is then made read-only
    ''' and does not react to hovering.
    ''' </summary>
    Protected ReadOnly Property IsMBControled As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.MBControled
        End Get
    End Property

    ''' <summary>
    ''' Counts the self-weight and snow line-load elements that were created and are still in the
    ''' part's Collection, so the result is 0, 1 or 2.
    ''' </summary>
    Public ReadOnly Property count As Integer
        Get
            Dim cnt = 0
            If Not loadSlab Is Nothing And Collection.Contains(loadSlab) Then
                cnt += 1
            End If
            If Not loadSnow Is Nothing And Collection.Contains(loadSnow) Then
                cnt += 1
            End If
            Return cnt
        End Get
    End Property

    'Member
    Dim AMU As IHitMeasurementService
    ''' <summary>
    ''' Supplies the display name and index that form labels of the form "name+index = value".
    ''' </summary>
    Dim TVName As ITVName
    Dim pos As HitPosition
    Dim hHit As hHitGeometry
    ''' <summary>
    ''' Set in Init; ModifyGraphic, Move and W do their layout work only when this is a
    ''' Case2SlabGeometrie.
    ''' </summary>
    Dim geodata As Case2SlabGeometrie
    Dim loadSlab As vp_LineLoad
    Dim loadCover As vp_LineLoad
    Dim loadP As vp_LineLoad
    Dim loadBal As vp_Arrow
    Dim loadM As vp_ArcMoment
    Dim loadSnow As vp_LineLoad
    ''' <summary>
    ''' Chooses which slab dimension W draws as the width. Together with the geometry case, it also
    ''' decides whether the edge arrow and moment appear and at which end.
    ''' </summary>
    Dim direction As ExtraLineLoad.DirectionType
    ''' <summary>
    ''' Drawn height that the largest load, maxQ, maps to; the moment arc is also placed at -height.
    ''' </summary>
    Dim height As Double

    ''' <summary>
    ''' Lower-left anchor of the stack; only the constructor and MoveTo change it, while Move only
    ''' offsets from it.
    ''' </summary>
    Dim startPoint As New PointF
    Dim x As Double
    Dim l As Double
    ''' <summary>
    ''' Vertical gap between stacked loads, set in Init from the viewport font.
    ''' </summary>
    Dim margin As Double
    ''' <summary>
    ''' Largest displayed value; getHeight divides by it to scale every load.
    ''' </summary>
    Dim maxQ As Double

    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Stores the placement parameters and resolves the measurement and naming services; no element
    ''' exists until Init runs.
    ''' </summary>
    Sub New(serviceContainer As IServiceProvider, _Viewport As vp_Viewport, direction As ExtraLineLoad.DirectionType, height As Double, startPointX As Double, startPointY As Double)
        MyBase.New(_Viewport)
        m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))

        Me.direction = direction
        Me.height = height
        startPoint.X = startPointX
        startPoint.Y = startPointY

        AMU = m_serviceContainer.GetService(Of IHitMeasurementService)()
        TVName = m_serviceContainer.GetService(Of ITVName)()
    End Sub

    ''' <summary>
    ''' The component is looked up from the current position on every read, so values follow edits,
    ''' but pos must already be set by Init.
    ''' </summary>
    Private ReadOnly Property SlabLoad As LoadsCase4To6
        Get
            Return pos.Loads.GetComponent(Of LoadsCase4To6)
        End Get
    End Property

    Private ReadOnly Property SnowLoad As SnowLoad
        Get
            Return pos.Loads.GetComponent(Of SnowLoad)
        End Get
    End Property

    Private ReadOnly Property TrainLoad As LoadTrain
        Get
            Return pos.Loads.GetComponent(Of LoadTrain)
        End Get
    End Property

    Public ReadOnly Property SlabLoadSlabQ As Double
        Get
            If SlabLoad IsNot Nothing Then
                If SlabLoad.gSlabAuto Then
                    ' With automatic self-weight the value is slab thickness in metres times 25,
                    ' taken as kN/m² and converted to the display unit; e.g. h = 0.2 m gives 5
                    ' kN/m².
                    Return MeasurementBase(Of Distributedload, MeasurementUnit(Of Distributedload)).Convert(hHit.h(Linear.m) * 25, Distributedload.kN_m2, AMU.DistributedloadUnit)
                Else
                    Return SlabLoad.gSlab(AMU.DistributedloadUnit)
                End If
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property SlabLoadCoverQ As Double
        Get
            If SlabLoad IsNot Nothing Then
                Return SlabLoad.gCover(AMU.DistributedloadUnit)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property SlabLoadPQ As Double
        Get
            If SlabLoad IsNot Nothing Then
                Return SlabLoad.p(AMU.DistributedloadUnit)
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' The edge load is read in the line-load unit, unlike the area loads above; the moment below
    ''' uses the line-moment unit.
    ''' </summary>
    Public ReadOnly Property SlabLoadBalQ As Double
        Get
            If SlabLoad IsNot Nothing Then
                Return SlabLoad.gBal(AMU.LineloadUnit)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property SlabLoadMQ As Double
        Get
            If SlabLoad IsNot Nothing Then
                Return SlabLoad.mR(AMU.LineMomentUnit)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property SnowLoadQ As Double
        Get
            If SnowLoad IsNot Nothing Then
                Return SnowLoad.s0(AMU.DistributedloadUnit)
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' A new maximum rescales every load height through ModifyGraphic; assigning the current value
    ''' does nothing.
    ''' </summary>
    Public Property Q As Double
        Get
            Return maxQ
        End Get
        Set(value As Double)
            If maxQ = value Then Return
            maxQ = value
            ModifyGraphic()
        End Set
    End Property

    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init
        ' Clear removes elements from an earlier Init, because CreateNewGraphic adds fresh ones.
        Clear()
        pos = position
        geodata = pos.Geometry.GetComponent(Of Case2SlabGeometrie)
        hHit = pos.Geometry.GetComponent(Of hHitGeometry)
        ' The margin grows with the font so labels don't overlap; e.g. a font height of 12 gives
        ' 0.12 + 0.04 = 0.16.
        margin = Viewport.Font.Height / 100 + 0.04
        CreateNewGraphic()
    End Sub

    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting

    End Sub

    ''' <summary>
    ''' Every change triggers a full redraw; changedProperty is not inspected.
    ''' </summary>
    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        ModifyGraphic()
    End Sub
    Private Sub CreateNewGraphic()
        ' Old colour bindings are disposed before new elements are built, so they stop driving
        ' discarded elements.
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        Dim loadColorProxy As ColorProxyController = Me.m_serviceContainer.GetService(Of ColorProxyController)()
        If SlabLoad IsNot Nothing Then
            loadSlab = New vp_LineLoad(Viewport)
            Add(loadSlab)
            ' Each element takes the current load colour at once, and a one-way binding keeps it
            ' in step with later changes; without the proxy the element keeps its default colour.
            If Not ReferenceEquals(loadColorProxy, Nothing) Then
                loadSlab.LineColor = loadColorProxy.LoadColor
                m_bindings.Add(
                    LambdaBinding.BindOneWay(Of Color)(
                        Function() loadColorProxy.LoadColor,
                        Function() loadSlab.LineColor))
            End If
            loadCover = New vp_LineLoad(Viewport)
            Add(loadCover)
            If Not ReferenceEquals(loadColorProxy, Nothing) Then
                loadCover.LineColor = loadColorProxy.LoadColor
                m_bindings.Add(
                    LambdaBinding.BindOneWay(Of Color)(
                        Function() loadColorProxy.LoadColor,
                        Function() loadCover.LineColor))
            End If
            loadP = New vp_LineLoad(Viewport)
            Add(loadP)
            If Not ReferenceEquals(loadColorProxy, Nothing) Then
                loadP.LineColor = loadColorProxy.LoadColor
                m_bindings.Add(
                    LambdaBinding.BindOneWay(Of Color)(
                        Function() loadColorProxy.LoadColor,
                        Function() loadP.LineColor))
            End If

            ' The edge arrow and moment are drawn for direction X in any geometry case, and for
            ' direction Y only in Case4 or Case5.
            If (direction = ExtraLineLoad.DirectionType.X) Or (pos.Geometry.GeometryCase = "Case4" Or pos.Geometry.GeometryCase = "Case5") Then
                loadBal = New vp_Arrow(Viewport)
                Add(loadBal)
                If Not ReferenceEquals(loadColorProxy, Nothing) Then
                    loadBal.LineColor = loadColorProxy.LoadColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                            Function() loadColorProxy.LoadColor,
                            Function() loadBal.LineColor))
                End If
                ' Tripled width makes the concentrated edge actions stand out from the line loads.
                loadBal.LineWidth *= 3
                ' In direction Y with Case4 or Case5 the arrow sits at the right end (see Move),
                ' so its label is aligned Near; otherwise it is aligned Far.
                If (direction = ExtraLineLoad.DirectionType.Y) And (pos.Geometry.GeometryCase = "Case4" Or pos.Geometry.GeometryCase = "Case5") Then
                    loadBal.Text.HorizontalAlignment = StringAlignment.Near
                Else
                    loadBal.Text.HorizontalAlignment = StringAlignment.Far
                End If

                loadM = New vp_ArcMoment(Viewport)
                Add(loadM)
                If Not ReferenceEquals(loadColorProxy, Nothing) Then
                    loadM.LineColor = loadColorProxy.LoadColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                            Function() loadColorProxy.LoadColor,
                            Function() loadM.LineColor))
                End If
                loadM.LineWidth *= 3
            Else
                ' Set to Nothing so that ModifyGraphic and Move skip these elements instead of
                ' touching ones from a previous build.
                loadBal = Nothing
                loadM = Nothing
            End If
        Else
            loadSlab = Nothing
            loadCover = Nothing
            loadP = Nothing
            loadBal = Nothing
            loadM = Nothing
        End If

        If SnowLoad IsNot Nothing Then
            loadSnow = New vp_LineLoad(Viewport)
            Add(loadSnow)
            If Not ReferenceEquals(loadColorProxy, Nothing) Then
                loadSnow.LineColor = loadColorProxy.LoadColor
                m_bindings.Add(
                    LambdaBinding.BindOneWay(Of Color)(
                        Function() loadColorProxy.LoadColor,
                        Function() loadSnow.LineColor))
            End If
        Else
            loadSnow = Nothing
        End If

        ' maxQ has to be set before ModifyGraphic, because getHeight divides every value by
        ' it. It is taken from self-weight, finishes, live load, the edge line load and snow.
        maxQ = SlabLoadSlabQ
        maxQ = System.Math.Max(maxQ, SlabLoadCoverQ)
        maxQ = System.Math.Max(maxQ, SlabLoadPQ)
        maxQ = System.Math.Max(maxQ, SlabLoadBalQ)
        maxQ = System.Math.Max(maxQ, SnowLoadQ)
        ModifyGraphic()
    End Sub

    Private Sub ModifyGraphic()
        ' TypeOf is False for Nothing, so no element is updated before Init has found a
        ' Case2SlabGeometrie; the bounds are still recomputed below.
        If TypeOf (Me.geodata) Is Case2SlabGeometrie Then
            Dim Q As Double = 0
            Dim unit As String = String.Empty
            Dim ID As String = String.Empty

            If Not loadSlab Is Nothing AndAlso SlabLoad IsNot Nothing Then
                Q = SlabLoadSlabQ
                unit = AMU.Format(AMU.DistributedloadUnit)
                ID = TVName.getName("gPL") & TVName.getIndex("gPL")

                loadSlab.SetValue(startPoint.X, startPoint.Y, W, getHeight(Q), 0.0,
                                  ID & " = " & Q.ToString(unit), Q, Q)
                ' Self-weight is editable only when entered by hand; the automatic value follows
                ' the slab thickness.
                SetAllowEditProperies(loadSlab, "gk", Nothing, (Not SlabLoad.gSlabAuto) AndAlso (Not IsMBControled))

                Q = SlabLoadCoverQ
                ID = TVName.getName("gBel") & TVName.getIndex("gBel")

                loadCover.SetValue(startPoint.X, startPoint.Y, W, getHeight(Q), 0.0,
                                   ID & " = " & Q.ToString(unit), Q, Q)
                SetAllowEditProperies(loadCover, "gCover", Nothing, Not IsMBControled)

                Q = SlabLoadPQ
                ID = TVName.getName("p") & TVName.getIndex("p")

                loadP.SetValue(startPoint.X, startPoint.Y, W, getHeight(Q), 0.0,
                               ID & " = " & Q.ToString(unit), Q, Q)
                SetAllowEditProperies(loadP, "p", Nothing, Not IsMBControled)

                If Not loadBal Is Nothing Then
                    Q = SlabLoadBalQ
                    unit = AMU.Format(AMU.LineloadUnit)
                    ID = TVName.getName("gGel") & TVName.getIndex("gGel")

                    ' The arrow's length comes from getHeight, with angle 90; its position is left
                    ' at the origin here and set by the Move(0, 0) call below.
                    loadBal.SetValue(0, 0, getHeight(Q), 90, ID & " = " & Q.ToString(unit), Q, Q)
                    SetAllowEditProperies(loadBal, "gBal", Nothing, Not IsMBControled)
                End If

                If Not loadM Is Nothing Then
                    Q = SlabLoadMQ
                    unit = AMU.Format(AMU.LineMomentUnit)
                    ID = TVName.getName("mR") & TVName.getIndex("mR")

                    ' The arc is placed at -height with no value-scaled size, which is why mR is
                    ' left out of maxQ. The last flag is true exactly in the right-end case that
                    ' Move uses.
                    loadM.SetValue(0, -height, 0.1, ID & " = " & Q.ToString(unit),
                                   ((direction = ExtraLineLoad.DirectionType.Y) And
                                   (pos.Geometry.GeometryCase = "Case4" Or pos.Geometry.GeometryCase = "Case5")))
                    loadM.Text.HorizontalAlignment = StringAlignment.Near
                    SetAllowEditProperies(loadM, "mR", Nothing, Not IsMBControled)
                End If
            End If

            If Not loadSnow Is Nothing AndAlso SnowLoad IsNot Nothing Then
                Q = SnowLoadQ
                unit = AMU.Format(AMU.DistributedloadUnit)
                ID = TVName.getName("s") & TVName.getIndex("s")

                loadSnow.SetValue(startPoint.X, startPoint.Y, W, getHeight(Q), 0.0,
                                  ID & " = " & Q.ToString(unit), Q, Q)
                SetAllowEditProperies(loadSnow, "s0", Nothing, Not IsMBControled)
            End If

            ' Restacks every element from startPoint, because the heights may have changed with
            ' the new values.
            Move(0, 0)

        End If
        SetBounds()
    End Sub

    ''' <summary>
    ''' Maps a value to a drawn height of height × wQ / maxQ, with a floor of 0.05 so small or zero
    ''' loads stay visible. E.g. with height 1 and maxQ 10, a value of 2 gives 0.2 and 0.3 gives
    ''' 0.05. Abs gives negative values the same height as positive ones, and maxQ 0 gives 0.05 for
    ''' every value.
    ''' </summary>
    Private Function getHeight(wQ As Double) As Double
        If maxQ = 0 Then Return 0.05
        Dim hh = Math.Abs(height * (wQ / maxQ))
        If hh < 0.05 Then hh = 0.05
        Return hh
    End Function

    ''' <summary>
    ''' Drawn width in metres: the span along the chosen direction, B or L, or Lkx/Lky for a
    ''' Case5SlabGeometrie. It is 0 when geodata is not a Case2SlabGeometrie or direction matches
    ''' neither case.
    ''' </summary>
    Private ReadOnly Property W As Double
        Get
            Dim retVal As Double = 0
            If TypeOf (Me.geodata) Is Case2SlabGeometrie Then
                Dim g = CType(Me.geodata, Case2SlabGeometrie)
                Select Case direction
                    Case ExtraLineLoad.DirectionType.Y
                        If TypeOf (Me.geodata) Is Case5SlabGeometrie Then
                            retVal = CType(Me.geodata, Case5SlabGeometrie).Lkx(Linear.m)
                        Else
                            retVal = g.B(Linear.m)
                        End If
                    Case ExtraLineLoad.DirectionType.X
                        If TypeOf (Me.geodata) Is Case5SlabGeometrie Then
                            retVal = CType(Me.geodata, Case5SlabGeometrie).Lky(Linear.m)
                        Else
                            retVal = g.L(Linear.m)
                        End If
                End Select
            End If
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Makes the new point the lasting anchor, unlike Move, which only offsets, then restacks.
    ''' </summary>
    Public Overrides Sub MoveTo(x As Double, y As Double)
        startPoint.X = x
        startPoint.Y = y
        Move(0, 0)
    End Sub

    ''' <summary>
    ''' Stacks the line loads upward from startPoint in the order self-weight, finishes, live load,
    ''' snow. Each starts at the previous element's getHeight plus margin; x and y shift the
    ''' placement without changing startPoint. E.g. with startY 0, self-weight height 0.5 and margin
    ''' 0.16, finishes start at 0.66.
    ''' </summary>
    Public Overrides Sub Move(x As Double, y As Double)
        If TypeOf (Me.geodata) Is Case2SlabGeometrie Then
            Dim actY = startPoint.Y

            If Not loadSlab Is Nothing AndAlso SlabLoad IsNot Nothing Then
                loadSlab.MoveTo(startPoint.X + x, actY + y)

                actY += getHeight(SlabLoadSlabQ)
                actY += margin

                ' The arrow and moment sit at startPoint outside the stack: at the right end X + W
                ' in the Y Case4/Case5 case, otherwise at the left end.
                If Not loadBal Is Nothing Then
                    If (direction = ExtraLineLoad.DirectionType.Y) And
                       (pos.Geometry.GeometryCase = "Case4" Or pos.Geometry.GeometryCase = "Case5") Then

                        loadBal.MoveTo(startPoint.X + W + x, startPoint.Y + y)
                    Else
                        loadBal.MoveTo(startPoint.X + x, startPoint.Y + y)
                    End If
                End If

                If Not loadM Is Nothing Then
                    If (direction = ExtraLineLoad.DirectionType.Y) And
                       (pos.Geometry.GeometryCase = "Case4" Or pos.Geometry.GeometryCase = "Case5") Then

                        loadM.MoveTo(startPoint.X + W + x, startPoint.Y + y)
                    Else
                        loadM.MoveTo(startPoint.X + x, startPoint.Y + y)
                    End If
                End If

                loadCover.MoveTo(startPoint.X + x, actY + y)
                actY += getHeight(SlabLoadCoverQ)
                actY += margin

                loadP.MoveTo(startPoint.X + x, actY + y)
                actY += getHeight(SlabLoadPQ)
                actY += margin
            End If

            ' Snow follows the slab loads when they exist; otherwise it starts at startPoint.
            If Not loadSnow Is Nothing AndAlso SnowLoad IsNot Nothing Then
                loadSnow.MoveTo(startPoint.X + x, actY + y)

                actY += getHeight(SnowLoadQ)
                actY += margin
            End If

            SetBounds()
        End If
    End Sub

    ''' <summary>
    ''' Must add the same heights and margins as Move so the bounds match the stack. The arrow and
    ''' moment are not included, and the bounds start at startPoint whatever offset Move was given.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        mBounds.X = startPoint.X
        mBounds.Y = startPoint.Y
        mBounds.Width = W

        Dim actY = startPoint.Y

        If Not loadSlab Is Nothing AndAlso SlabLoad IsNot Nothing Then
            actY += getHeight(SlabLoadSlabQ)
            actY += margin
            actY += getHeight(SlabLoadCoverQ)
            actY += margin
            actY += getHeight(SlabLoadPQ)
            actY += margin
        End If
        If Not loadSnow Is Nothing AndAlso SnowLoad IsNot Nothing Then
            actY += getHeight(SnowLoadQ)
            actY += margin
        End If
        mBounds.Height = actY - startPoint.Y
    End Sub

    Private Sub SetAllowEditProperies(dl As IEditable, id As String, tag As Object)
        SetAllowEditProperies(dl, id, tag, True)
    End Sub

    ''' <summary>
    ''' Hovering and editing are switched together, so read-only elements also ignore the mouse.
    ''' </summary>
    Private Sub SetAllowEditProperies(dl As IEditable, id As String, tag As Object, allowEdit As Boolean)
        dl.ID = id
        dl.allowMouseOver = allowEdit
        dl.allowEdit = allowEdit
        dl.Tag = tag
    End Sub

    ''' <summary>
    ''' Created with the instance so CreateNewGraphic can dispose and clear it even on its first
    ''' call.
    ''' </summary>
    Private ReadOnly m_bindings As New List(Of LambdaBinding)
End Class
