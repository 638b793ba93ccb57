' Draws a plan view of the slab for one HitPosition: the outline, the thickened border line, point
' and line supports, dimension lines, x/y axis arrows and four cut symbols, plus child graphics
' for laying sections, line supports, special elements and transport anchors. Init stores the
' position, initialises the children and calls CreateNewGraphic. CreateNewGraphic sizes every
' shape for the geometry case and then places them through ModifyGraphic. Modify reacts to a
' changed property name by redoing only the affected parts. _InsulationWidth is shared state, so
' SetInsulationWidth runs before any border or dimension is computed. Only geometry of type
' Case2SlabGeometrie gets the slab, border, supports and dimensions.
Imports FentaVan.Extensions
Imports SellaVia.Measurement
Imports SellaVia.Measurement.Angle
Imports SellaVia.Measurement.Force
Imports SellaVia.Measurement.Linear
Imports SellaVia.Measurement.Stress
Imports SellaVia.Measurement.Temperature
Imports SellaVia.Measurement.WeightMass
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts
Imports Hardcodet.Util.Dependencies

Public Class GeoPlan
    Inherits vp_PartPicture
    Implements IHITGraphic

    ''' <summary>
    ''' Gap between the drawing's bounds and each cut symbol, used by ModifyCutSymbols.
    ''' </summary>
    Private _CuSymbolDistance As Double = 0.2
    Private _AdditionalSupportWidth As Double = 0.08 'in m
    ''' <summary>
    ''' Inset of point supports from the slab corners: 0.08 / 2 + 0.025 = 0.065, so a circle of
    ''' radius 0.04 sits 0.025 inside both edges.
    ''' </summary>
    Private _MarginDistance As Double = _AdditionalSupportWidth / 2 + 0.025
    Private _Pos As HitPosition = Nothing
    Private _GeoCase As String = String.Empty
    Private _GeoData As IGeoData
    Private _Slab As vp_Polygon
    Private _Border As vp_PolyLine
    ''' <summary>
    ''' Reset to 0.08 or set to 0.12 by SetInsulationWidth, and read by ModifyBorder and
    ''' ModifyDimensionLine.
    ''' </summary>
    Private _InsulationWidth As Double = 0.08 'in m
    Private _DimLineB As vp_Dimensional_Line
    Private _DimLineB80Left As vp_Dimensional_Line
    Private _DimLineB80Right As vp_Dimensional_Line
    Private _DimLineL As vp_Dimensional_Line
    Private _DimLineL80Top As vp_Dimensional_Line
    Private _DimLineLst As vp_Dimensional_Line
    Private _DimLineLkx As vp_Dimensional_Line
    Private _DimLineLky As vp_Dimensional_Line
    ''' <summary>
    ''' Length of the border stubs drawn past the slab edge in the Case3 and Case4 borders.
    ''' </summary>
    Private Const _Overhang As Double = 0.5 'in m

    'Additional support
    Private _PointSupport As New List(Of vp_Circle)
    ''' <summary>
    ''' Created only for Case6, where it stands in for the two point supports when the bearing has
    ''' no point support.
    ''' </summary>
    Private _LineSupport As vp_RectangleP

    'Cut symbols
    Private _CutAASymbolBottom As CutSymbol
    Private _CutAASymbolTop As CutSymbol
    Private _CutBBSymbolLeft As CutSymbol
    Private _CutBBSymbolRight As CutSymbol

    Private xCoord As vp_PolygonArrow
    Private yCoord As vp_PolygonArrow
    Private xCoordText As vp_Text
    Private yCoordText As vp_Text
    Private _Support As GeoPlanLineSupport
    Private _LayingSections As GeoPlanLayingSections
    Private _HTSpecialElements As HTElementsSituationPlan
    Private _TransportAnchors As TransportAnchorSituationPlan
    Private ReadOnly m_serviceContainer As IServiceProvider
    Private ReadOnly m_bindings As New List(Of LambdaBinding)

    ''' <summary>
    ''' Builds the child graphics without a viewport; both constructors create the same three
    ''' children so Init can call them straight away.
    ''' </summary>
    Protected Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New()
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        _LayingSections = New GeoPlanLayingSections(serviceContainer)
        _HTSpecialElements = New HTElementsSituationPlan(serviceContainer)
        _TransportAnchors = New TransportAnchorSituationPlan(serviceContainer)
    End Sub

    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal _Viewport As vp_Viewport)
        MyBase.New(_Viewport)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        _LayingSections = New GeoPlanLayingSections(serviceContainer)
        _HTSpecialElements = New HTElementsSituationPlan(serviceContainer)
        _TransportAnchors = New TransportAnchorSituationPlan(serviceContainer)
    End Sub

    ''' <summary>
    ''' In ModulBuilder mode the B, L and case-specific dimension lines get neither mouse-over nor
    ''' editing.
    ''' </summary>
    Protected ReadOnly Property IsMBControled As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.ModulBuilder
        End Get
    End Property

    Public ReadOnly Property LayingSections As GeoPlanLayingSections
        Get
            Return _LayingSections
        End Get
    End Property

    ''' <summary>
    ''' Makes the cut symbols visible or invisible.
    ''' </summary>
    ''' <value><c>true</c> if the cut symbol is visible; otherwise, <c>false</c>.</value>
    Public WriteOnly Property CutSymbolVisibility() As Boolean
        Set(ByVal value As Boolean)
            _CutAASymbolBottom.Visible = value
            _CutAASymbolTop.Visible = value
            _CutBBSymbolLeft.Visible = value
            _CutBBSymbolRight.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Clear, so this version runs only when called through a GeoPlan reference.
    ''' It empties the point supports and drops the case-specific dimension lines, so the Select
    ''' blocks in CreateNewGraphic rebuild them for the new case with indices starting at 0.
    ''' </summary>
    Public Shadows Sub Clear()
        MyBase.Clear()
        _PointSupport.Clear()
        _LineSupport = Nothing
        _DimLineLst = Nothing
        _DimLineLkx = Nothing
        _DimLineLky = Nothing
        _HTSpecialElements.Clear()
        _TransportAnchors.Clear()
    End Sub

    ''' <summary>
    ''' Initializes this GeoPlan instance.
    ''' </summary>
    ''' <param name="position">The actual position, which must be printed</param>
    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init
        ' Clear comes first so shapes from a previous position or case are not kept alongside the
        ' new ones.
        Clear()

        _Pos = position
        _GeoCase = _Pos.Geometry.GeometryCase
        _GeoData = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        ' A fresh line-support child is built for each position; CreateNewGraphic adds it to the
        ' drawing only for Case2SlabGeometrie data.
        _Support = New GeoPlanLineSupport(m_serviceContainer)
        _Support.Init(_Pos)

        _LayingSections.Init(_Pos)

        'Init for special elements
        _HTSpecialElements.Init(_Pos)

        'Init for transport anchors
        _TransportAnchors.Init(_Pos)

        ' Runs last, once _Pos, _GeoCase, _GeoData and every child are set, because it reads all
        ' of them.
        CreateNewGraphic()
    End Sub

    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    ''' <summary>
    ''' SetInsulationWidth runs first so any border or dimension redrawn below uses the width for
    ''' the current design code. A geometry or bearing-part change redoes the whole graphic and
    ''' returns early; otherwise only supports, border and dimensions are updated as the name
    ''' requires, and the line-support child is always rebuilt.
    ''' </summary>
    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        SetInsulationWidth()
        _LayingSections.Modify(changedProperty)
        ' Either name triggers ModifyGraphic, which already rebuilds the support child and updates
        ' special elements and anchors, so the rest of the method is skipped.
        If changedProperty.IndexOf("Geometrie") > -1 Or changedProperty.Contains("BearingPartList") Then
            ModifyGraphic()
            SetBounds()
            Exit Sub
        End If

        If changedProperty.IndexOf("Support") > -1 Then
            ModifyAdditionalSupports()
        End If

        ' Only Case2SlabGeometrie data has a border and dimension lines to move when the
        ' insulation width changes.
        If changedProperty.Contains("InsulatingWidth") AndAlso TypeOf _GeoData Is Case2SlabGeometrie Then
            ModifyBorder()
            ModifyDimensionLine()
        End If

        ' The line-support child is swapped for a fresh instance initialised from _Pos instead of
        ' being updated in place.
        If _Support IsNot Nothing Then
            Remove(_Support)
            _Support.Clear()
            _Support = Nothing
            _Support = New GeoPlanLineSupport(m_serviceContainer)
            _Support.Init(_Pos)
            Add(_Support)
        End If

        _Support.Modify("IModel")

        'Modify shape of special elements
        _HTSpecialElements.Modify("IModel")

        'Modify shape of transport anchors
        _TransportAnchors.Modify("IModel")
        ' Bounds are recomputed last so they cover every shape moved above.
        SetBounds()
    End Sub

    ''' <summary>
    ''' Picks point counts, supports and dimension lines by case, adds every shape, then places
    ''' them. Case5 gets a 6-point slab outline; the other cases get 4 corners. Supports per case:
    ''' Case4 one circle, Case5 three, Case6 two circles plus a line rectangle. Other geometry types
    ''' get only the laying sections, special elements and transport anchors.
    ''' </summary>
    Private Sub CreateNewGraphic()
        If TypeOf _GeoData Is Case2SlabGeometrie Then
            _Slab = New vp_Polygon()
            Add(_Slab)
            Select Case _GeoCase
                Case "Case5"
                    _Slab.CreatePoints(6)
                Case Else
                    _Slab.CreatePoints(4)
            End Select

            InitBorder()

            Select Case _GeoCase
                Case "Case4"
                    _PointSupport.Add(New vp_Circle())
                Case "Case5"
                    _PointSupport.Add(New vp_Circle())
                    _PointSupport.Add(New vp_Circle())
                    _PointSupport.Add(New vp_Circle())
                Case "Case6"
                    _PointSupport.Add(New vp_Circle())
                    _PointSupport.Add(New vp_Circle())
                    _LineSupport = New vp_RectangleP()
                Case Else

            End Select

            ' Each point support is drawn red on yellow, whatever the case.
            For i = 0 To _PointSupport.Count() - 1
                Add(_PointSupport(i))
                _PointSupport(i).LineColor = Color.Red
                _PointSupport(i).FillColor = Color.Yellow
            Next

            If _LineSupport IsNot Nothing Then
                Add(_LineSupport)
                _LineSupport.LineColor = Color.Red
                _LineSupport.FillColor = Color.Yellow
            End If

            ' ID "B" and ID "L" name the editable dimensions, with editing and mouse-over turned
            ' off in ModulBuilder mode.
            _DimLineB = New vp_Dimensional_Line(Viewport)
            _DimLineB.ID = "B"
            _DimLineB.allowMouseOver = Not IsMBControled
            _DimLineB.allowEdit = Not IsMBControled

            ' The two short B dimensions and the L top dimension show the insulation width beside
            ' the slab and carry no ID or edit flags.
            _DimLineB80Left = New vp_Dimensional_Line(Viewport)
            _DimLineB80Right = New vp_Dimensional_Line(Viewport)

            _DimLineL = New vp_Dimensional_Line(Viewport)
            _DimLineL.ID = "L"
            _DimLineL.allowEdit = Not IsMBControled
            _DimLineL.allowMouseOver = Not IsMBControled
            _DimLineL80Top = New vp_Dimensional_Line(Viewport)

            Add(_DimLineB)
            Add(_DimLineB80Left)
            Add(_DimLineB80Right)
            Add(_DimLineL)
            Add(_DimLineL80Top)

            xCoord = New vp_PolygonArrow(Viewport)
            yCoord = New vp_PolygonArrow(Viewport)
            xCoord.SetValue(0, 0, -0.25, 0)
            yCoord.SetValue(-0.25, 0.25, -0.25, 90)
            xCoordText = New vp_Text(Viewport)
            yCoordText = New vp_Text(Viewport)
            Add(xCoord)
            Add(yCoord)
            Add(xCoordText)
            Add(yCoordText)

            ' Case3 and Case6 share one extra dimension line with a different ID ("Lk" or "Lst");
            ' Case5 gets two, for Lkx and Lky.
            Select Case _GeoCase
                Case "Case3", "Case6"
                    _DimLineLst = New vp_Dimensional_Line(Viewport)
                    If (_GeoCase = "Case3") Then
                        _DimLineLst.ID = "Lk"
                    Else
                        _DimLineLst.ID = "Lst"
                    End If
                    _DimLineLst.allowMouseOver = Not IsMBControled
                    _DimLineLst.allowEdit = Not IsMBControled
                    Add(_DimLineLst)
                Case "Case5"
                    _DimLineLkx = New vp_Dimensional_Line(Viewport)
                    _DimLineLkx.ID = "Lkx"
                    _DimLineLkx.allowMouseOver = Not IsMBControled
                    _DimLineLkx.allowEdit = Not IsMBControled
                    Add(_DimLineLkx)
                    _DimLineLky = New vp_Dimensional_Line(Viewport)
                    _DimLineLky.ID = "Lky"
                    _DimLineLky.allowMouseOver = Not IsMBControled
                    _DimLineLky.allowEdit = Not IsMBControled
                    Add(_DimLineLky)
            End Select

            'Show laying section situations
            Add(_LayingSections)

            'Show the model
            Add(_Support)

            'Add Special Elements
            Add(_HTSpecialElements)

            'Add Transport anchors
            Add(_TransportAnchors)


            ' The cut symbols start at the origin with a rotation and letter; ModifyCutSymbols
            ' later moves them outside the drawing's bounds.
            _CutAASymbolBottom = New CutSymbol()
            Add(_CutAASymbolBottom)
            _CutAASymbolBottom.SetValues(0, 0, 90, "A")

            _CutAASymbolTop = New CutSymbol()
            Add(_CutAASymbolTop)
            _CutAASymbolTop.SetValues(0, 0, 90, "A")

            _CutBBSymbolLeft = New CutSymbol()
            Add(_CutBBSymbolLeft)
            _CutBBSymbolLeft.SetValues(0, 0, 0, "B")

            _CutBBSymbolRight = New CutSymbol()
            Add(_CutBBSymbolRight)
            _CutBBSymbolRight.SetValues(0, 0, 0, "B")

            ' ModifyGraphic places the slab, border, dimensions and cut symbols; the supports and
            ' children are then updated, and ModifyCutSymbols runs again last so the symbols are
            ' placed after the children have been modified.
            ModifyGraphic()
            ModifyAdditionalSupports()
            _Support.Modify("IModel")
            _HTSpecialElements.Modify("IModel")
            _TransportAnchors.Modify("IModel")
            ModifyCutSymbols()
        Else
            Add(_LayingSections)
            'Add Special Elements
            Add(_HTSpecialElements)

            'Add Transport anchors
            Add(_TransportAnchors)

        End If
        ' Colour bindings are built once all shapes exist, and shapes that stayed Nothing are
        ' skipped.
        setColorsAndBindings()
        SetBounds()
    End Sub

    ''' <summary>
    ''' Replaces any previous border with a new polyline of double line width whose point count
    ''' depends on the case: Case2 and Case6 get 2, Case3 6, Case4 5 and Case5 3. For any other case
    ''' the border is still added but gets no points.
    ''' </summary>
    Private Sub InitBorder()
        If _Border IsNot Nothing Then
            Remove(_Border)
            _Border = Nothing
        End If

        _Border = New vp_PolyLine()
        Add(_Border)
        _Border.LineWidth *= 2
        Select Case _GeoCase
            Case "Case2", "Case6"
                _Border.CreatePoints(2)
            Case "Case3"
                _Border.CreatePoints(6)
            Case "Case4"
                _Border.CreatePoints(5)
            Case "Case5"
                _Border.CreatePoints(3)
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Redraws the slab, border, support child, special elements, anchors, dimensions and cut
    ''' symbols. Cut symbols come last because they are placed from the bounds of everything before
    ''' them.
    ''' </summary>
    Private Sub ModifyGraphic()

        'Update InsulationWidth
        SetInsulationWidth()
        If TypeOf _GeoData Is Case2SlabGeometrie Then
            ModifySlab()

            ModifyBorder()

            If _Support IsNot Nothing Then
                Remove(_Support)
                _Support.Clear()
                _Support = Nothing
                _Support = New GeoPlanLineSupport(m_serviceContainer)
                _Support.Init(_Pos)
                Add(_Support)
            End If

            _Support.Modify("IModel")

            'Modify shape of special elements
            _HTSpecialElements.Modify("IModel")

            'Modify shape of transport anchors
            _TransportAnchors.Modify("IModel")

            ModifyDimensionLine()

            ModifyCutSymbols()

        End If
    End Sub

    ''' <summary>
    ''' Builds the slab outline from the origin. Each SetPointDelta is relative to the point before
    ''' it. With B = 2 and L = 1.5 the corners are (0,0), (2,0), (2,1.5) and (0,1.5). For Case5 with
    ''' B = 4, L = 3, Lkx = 1.5 and Lky = 1 the outline runs (0,0), (4,0), (4,3), (2.5,3), (2.5,1),
    ''' (0,1), which leaves a notch at the top left.
    ''' </summary>
    Private Sub ModifySlab()
        Dim B As Double
        Dim L As Double

        Select Case _GeoCase
            Case "Case2", "Case3", "Case4", "Case6"
                With DirectCast(_GeoData, Case2SlabGeometrie)
                    B = .B(m)
                    L = .L(m)
                    _Slab.SetPoint(0, 0, 0)
                    _Slab.SetPointDelta(1, B, 0)
                    _Slab.SetPointDelta(2, 0, L)
                    _Slab.SetPointDelta(3, -B, 0)
                End With
            Case "Case5"
                With DirectCast(_GeoData, Case5SlabGeometrie)
                    B = .B(m)
                    L = .L(m)
                    Dim Lkx As Double = .Lkx(m)
                    Dim Lky As Double = .Lky(m)

                    _Slab.SetPoint(0, 0, 0)
                    _Slab.SetPointDelta(1, B, 0)
                    _Slab.SetPointDelta(2, 0, L)
                    _Slab.SetPointDelta(3, -Lkx, 0)
                    _Slab.SetPointDelta(4, 0, -L + Lky, 0)
                    _Slab.SetPoint(5, 0, Lky)
                End With
        End Select

        ' Move x,y-coordinates of the slab
        xCoord.MoveTo(_Slab.Point(0).X + 0.25 - 0.00625, _Slab.Point(0).Y)
        yCoord.MoveTo(_Slab.Point(0).X, _Slab.Point(0).Y + 0.25 - 0.00625)
        xCoordText.SetValue(xCoord.StartPoint.X, xCoord.StartPoint.Y, "x")
        yCoordText.SetValue(yCoord.StartPoint.X, yCoord.StartPoint.Y, "y")

        'Add Additional support
        Select Case _GeoCase
            ' Case4 has one support at the slab corner at point 1 (B, 0), inset by
            ' _MarginDistance. With B = 2 the centre is (1.935, 0.065) and the radius is 0.04.
            Case "Case4"
                With DirectCast(_GeoData, Case2SlabGeometrie)
                    _PointSupport(0).SetValue(_Slab.Point(1).X - _MarginDistance, _Slab.Point(1).Y + _MarginDistance, _AdditionalSupportWidth / 2)
                End With

            Case "Case5"
                With DirectCast(_GeoData, Case5SlabGeometrie)
                    _PointSupport(0).SetValue(_Slab.Point(1).X - _MarginDistance, _Slab.Point(1).Y + _MarginDistance, _AdditionalSupportWidth / 2)
                    _PointSupport(1).SetValue(_Slab.Point(0).X + _MarginDistance, _Slab.Point(0).Y + _MarginDistance, _AdditionalSupportWidth / 2)
                    _PointSupport(2).SetValue(_Slab.Point(2).X - _MarginDistance, _Slab.Point(2).Y - _MarginDistance, _AdditionalSupportWidth / 2)
                End With

            ' Case6 puts both supports and the alternative line support at distToS = L − LSt from
            ' the bottom edge. With L = 3 and LSt = 1 the circles sit at y = 2, and the rectangle
            ' spans the full width B from y = 1.96 to 2.04.
            Case "Case6"
                With DirectCast(_GeoData, Case6SlabGeometrie)
                    Dim distToS As Double = (.L(m) - .LSt(m))
                    _PointSupport(0).SetValue(_Slab.Point(0).X + _MarginDistance, _Slab.Point(1).Y + distToS, _AdditionalSupportWidth / 2)
                    _PointSupport(1).SetValue(_Slab.Point(1).X - _MarginDistance, _Slab.Point(0).Y + distToS, _AdditionalSupportWidth / 2)
                    _LineSupport.SetValueC(_Slab.Point(0).X, _Slab.Point(0).Y + distToS - _AdditionalSupportWidth / 2, .B(m), _AdditionalSupportWidth)
                End With

            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Builds the border outside the slab, offset by the insulation width. Case2 and Case6 draw a
    ''' single line along the top. With B = 3, L = 2, Lk = 0.5 and width 0.08, Case3 runs
    ''' (−0.58,0.5), (−0.08,0.5), (−0.08,2.08), (3.08,2.08), (3.08,0.5), (3.58,0.5). Both ends are
    ''' 0.5 m overhang stubs at height Lk.
    ''' </summary>
    Private Sub ModifyBorder()
        InitBorder()
        Select Case _GeoCase
            Case "Case2", "Case6"
                With DirectCast(_GeoData, Case2SlabGeometrie)
                    _Border.SetPoint(0, -_InsulationWidth, .L(m) + _InsulationWidth)
                    _Border.SetPoint(1, .B(m) + _InsulationWidth, .L(m) + _InsulationWidth)
                End With

            Case "Case3"
                With DirectCast(_GeoData, Case3SlabGeometrie)
                    Dim LTemp As Double = .Lk(m)
                    'Outer border (from the the number 2 to the number 4 on the plan)
                    _Border.SetPoint(0, -(_Overhang + _InsulationWidth), LTemp)
                    _Border.SetPointDelta(1, _Overhang, 0)
                    _Border.SetPointDelta(2, 0, .L(m) - .Lk(m) + _InsulationWidth)
                    _Border.SetPointDelta(3, .B(m) + 2 * _InsulationWidth, 0)
                    _Border.SetPointDelta(4, 0, -(.L(m) - .Lk(m) + _InsulationWidth))
                    _Border.SetPointDelta(5, _Overhang, 0)
                End With

            ' Case4 runs from a stub at the bottom left, up the left side, across the top to x =
            ' B, then up a 0.5 m stub. With B = 2, L = 1.5: (−0.58,0), (−0.08,0), (−0.08,1.58),
            ' (2,1.58), (2,2.08).
            Case "Case4"
                With DirectCast(_GeoData, Case4SlabGeometrie)
                    'Outer border (from the the number 0 to the number 4 on the plan)
                    _Border.SetPoint(0, -(_Overhang + _InsulationWidth), 0)
                    _Border.SetPointDelta(1, _Overhang, 0)
                    _Border.SetPointDelta(2, 0, .L(m) + _InsulationWidth)
                    _Border.SetPointDelta(3, .B(m) + _InsulationWidth, 0)
                    _Border.SetPointDelta(4, 0, _Overhang)
                End With

            ' Case5 borders only the notch. With B = 4, L = 3, Lkx = 1.5, Lky = 1 and width 0.08
            ' the points are (−0.16,1.08), (2.42,1.08), (2.42,3.16).
            Case "Case5"
                With DirectCast(_GeoData, Case5SlabGeometrie)
                    Dim DeltaLengthInsulWidth As Double = 2 * _InsulationWidth

                    _Border.SetPoint(0, -DeltaLengthInsulWidth, .Lky(m) + _InsulationWidth)
                    _Border.SetPointDelta(1, DeltaLengthInsulWidth + .B(m) - .Lkx(m) - _InsulationWidth, 0)
                    _Border.SetPointDelta(2, 0, .L(m) - .Lky(m) - _InsulationWidth + DeltaLengthInsulWidth)
                End With

            Case Else
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Draws B along the bottom edge and L on the right. The right-hand offset grows with the case
    ''' so that L clears the other drawings: for Case3 it is B + 0.5 + insulation width, with Lk
    ''' drawn one dimension-line height inside that. For Case6 LSt is drawn at x = B and L one
    ''' height further out.
    ''' </summary>
    Private Sub ModifyDimensionLine()
        With DirectCast(_GeoData, Case2SlabGeometrie)
            'Show dimension of B
            _DimLineB.SetValue(0, 0, .B(m), 0, "B = ")
            ' Default placement of the insulation dimensions: left from −width to 0 and right from
            ' B to B + width. Visibility then follows the border, with both sides for Case3, the
            ' left only for Case4 and Case5, and none for Case2 and Case6.
            _DimLineB80Left.SetValue(-_InsulationWidth, 0, 0, 0, "", vp_DimensionalObject.DL_TextAlign.DL_MIDDLE)
            _DimLineB80Right.SetValue(.B(m), 0, .B(m) + _InsulationWidth, 0, "", vp_DimensionalObject.DL_TextAlign.DL_LEFT)
            Select Case _GeoCase
                Case "Case2", "Case6"
                    _DimLineB80Left.Visible = False
                    _DimLineB80Right.Visible = False
                Case "Case3"
                    _DimLineB80Left.Visible = True
                    _DimLineB80Right.Visible = True
                Case "Case4", "Case5"
                    _DimLineB80Left.Visible = True
                    _DimLineB80Right.Visible = False
            End Select

            Dim DimensionPosition As Double = .B(m)
            Select Case _GeoCase
                Case "Case3"
                    DimensionPosition += _Overhang + _InsulationWidth
                    Dim HitSlabGeometrieC3_C3 As Case3SlabGeometrie = DirectCast(_GeoData, Case3SlabGeometrie)
                    _DimLineLst.SetValue(DimensionPosition - _DimLineB.Height, 0, DimensionPosition - _DimLineB.Height, HitSlabGeometrieC3_C3.Lk(m), "Lk = ")
                Case "Case5"
                    Dim HitSlabGeometrieC5_C2 As Case5SlabGeometrie = DirectCast(_GeoData, Case5SlabGeometrie)
                    _DimLineLkx.SetValue(.B(m), .L(m), .B(m) - HitSlabGeometrieC5_C2.Lkx(m), .L(m), "Lk,x = ")
                    _DimLineLky.SetValue(0, HitSlabGeometrieC5_C2.Lky(m), 0, 0, "Lk,y = ")
                    ' For Case5 the left insulation dimension moves to the top edge of the notch,
                    ' running from x = B − Lkx outwards by the width. The top dimension runs down
                    ' the left side from Lky + width to Lky.
                    _DimLineB80Left.SetValue(.B(m) - HitSlabGeometrieC5_C2.Lkx(m), .L(m), .B(m) - HitSlabGeometrieC5_C2.Lkx(m) - _InsulationWidth, .L(m), "", vp_DimensionalObject.DL_TextAlign.DL_LEFT)
                    _DimLineL80Top.SetValue(0, HitSlabGeometrieC5_C2.Lky(m) + _InsulationWidth, 0, HitSlabGeometrieC5_C2.Lky(m), "", vp_DimensionalObject.DL_TextAlign.DL_MIDDLE)
                Case "Case6"
                    Dim HitSlabGeometrieC6_C2 As Case6SlabGeometrie = DirectCast(_GeoData, Case6SlabGeometrie)
                    _DimLineLst.SetValue(DimensionPosition, .L(m) - HitSlabGeometrieC6_C2.LSt(m), DimensionPosition, .L(m), "LSt = ")
                    DimensionPosition += _DimLineB.Height
            End Select

            'Show dimension of L
            _DimLineL.SetValue(DimensionPosition, 0, DimensionPosition, .L(m), "L = ")
            ' For every case except Case5, the top insulation dimension continues the L dimension
            ' upwards, from L to L + width.
            If _GeoCase <> "Case5" Then
                _DimLineL80Top.SetValue(DimensionPosition, .L(m), DimensionPosition, .L(m) + _InsulationWidth, "", vp_DimensionalObject.DL_TextAlign.DL_LEFT)
            End If
            _DimLineL80Top.Visible = True
        End With

    End Sub

    ''' <summary>
    ''' Sets support visibility from the bearing component that matches the position's own geometry
    ''' case. For Case6 the flag switches between the two circles and the line support, so exactly
    ''' one form shows.
    ''' </summary>
    Private Sub ModifyAdditionalSupports()
        Select Case _Pos.Geometry.GeometryCase
            Case "Case4"
                With _Pos.Bearing.GetComponentObject(Of HitBearingCase4)()
                    _PointSupport(0).Visible = .CornerPointSupport
                End With

            Case "Case5"
                With _Pos.Bearing.GetComponentObject(Of HitBearingCase5)()
                    _PointSupport(0).Visible = .CornerPointSupport
                    _PointSupport(1).Visible = .LeftPointSupport
                    _PointSupport(2).Visible = .RightPointSupport
                End With

            Case "Case6"
                With _Pos.Bearing.GetComponentObject(Of HitBearingCase6)()
                    _PointSupport(0).Visible = .PointSupport
                    _PointSupport(1).Visible = .PointSupport
                    _LineSupport.Visible = Not .PointSupport
                End With

            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' All four symbols are hidden before Reset and before Bounds is read. Each one is then moved
    ''' _CuSymbolDistance beyond the matching edge of the bounds, centred on that edge: A-A at the
    ''' bottom and top, B-B at the left and right. Example: bounds X = −0.58 and width 4.16 put both
    ''' A symbols at x = 1.5. B-B is shown again only for Case3, Case4 and Case5.
    ''' </summary>
    Private Sub ModifyCutSymbols()
        _CutAASymbolBottom.Visible = False
        _CutAASymbolTop.Visible = False
        _CutBBSymbolLeft.Visible = False
        _CutBBSymbolRight.Visible = False

        Reset()

        _CutAASymbolBottom.MoveTo(Bounds.X + Bounds.Width / 2, Bounds.Y - _CutAASymbolBottom.Bounds.Height - _CuSymbolDistance)
        _CutAASymbolTop.MoveTo(Bounds.X + Bounds.Width / 2, Bounds.Y + Bounds.Height + _CuSymbolDistance)
        _CutBBSymbolLeft.MoveTo(Bounds.X - _CutBBSymbolLeft.Bounds.Width - _CuSymbolDistance, Bounds.Y + Bounds.Height / 2)
        _CutBBSymbolRight.MoveTo(Bounds.X + Bounds.Width + _CuSymbolDistance, Bounds.Y + Bounds.Height / 2)

        _CutAASymbolBottom.Visible = True
        _CutAASymbolTop.Visible = True
        Select Case _GeoCase
            Case "Case3", "Case4", "Case5"
                _CutBBSymbolLeft.Visible = True
                _CutBBSymbolRight.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Starts from 0.08 m on each call, so a width raised earlier does not persist after the design
    ''' code or width option changes. It becomes 0.12 m only when the design code is one of the
    ''' listed ones and InsulatingWidth is SP.
    ''' </summary>
    Private Sub SetInsulationWidth()
        _InsulationWidth = 0.08 'in m
        If _Pos IsNot Nothing Then
            If (_Pos.GeneralStatements.DesignCode = "DIN 1045-1 HIT2" Or
                _Pos.GeneralStatements.DesignCode = "SIA 262 HIT2" Or
                _Pos.GeneralStatements.DesignCode = "CZ HIT2" Or
                _Pos.GeneralStatements.DesignCode = "CZ EC2 HIT2" Or
                _Pos.GeneralStatements.DesignCode = "EC2 CZ HIT2" Or
                _Pos.GeneralStatements.DesignCode = "BS HIT2" Or
                _Pos.GeneralStatements.DesignCode = "PL HIT2" Or
                _Pos.GeneralStatements.DesignCode = "A HIT2" Or
                _Pos.GeneralStatements.DesignCode = "NL HIT2" Or
                _Pos.GeneralStatements.DesignCode = "SWE HIT2" Or
                _Pos.GeneralStatements.DesignCode = "SWE EC2 HIT2" Or
                _Pos.GeneralStatements.DesignCode = "ETA HIT2" Or
                _Pos.GeneralStatements.DesignCode = "US HIT2" Or
                _Pos.GeneralStatements.DesignCode = "BEL HIT2") And
                _Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP Then

                _InsulationWidth = 0.12 'in m
            End If
        End If

    End Sub

    ''' <summary>
    ''' Old bindings are disposed and cleared first, so repeated calls do not stack several bindings
    ''' on one shape. Each shape that exists gets its colour from ColorProxyController, then a
    ''' one-way binding from the controller property to the shape. Without a registered controller
    ''' the shapes keep their default colours.
    ''' </summary>
    Private Sub setColorsAndBindings()
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        Dim fc As ColorProxyController = m_serviceContainer.GetService(Of ColorProxyController)()
        If Not ReferenceEquals(fc, Nothing) Then
            If Not ReferenceEquals(_Slab, Nothing) Then
                _Slab.FillColor = fc.SlabColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.SlabColor, Function() _Slab.FillColor))
            End If
            If Not ReferenceEquals(_DimLineB, Nothing) Then
                _DimLineB.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineB.LineColor))
            End If
            If Not ReferenceEquals(_DimLineB80Left, Nothing) Then
                _DimLineB80Left.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineB80Left.LineColor))
            End If
            If Not ReferenceEquals(_DimLineB80Right, Nothing) Then
                _DimLineB80Right.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineB80Right.LineColor))
            End If
            If Not ReferenceEquals(_DimLineL, Nothing) Then
                _DimLineL.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineL.LineColor))
            End If
            If Not ReferenceEquals(_DimLineL80Top, Nothing) Then
                _DimLineL80Top.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineL80Top.LineColor))
            End If
            If Not ReferenceEquals(_DimLineLst, Nothing) Then
                _DimLineLst.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineLst.LineColor))
            End If
            If Not ReferenceEquals(_DimLineLkx, Nothing) Then
                _DimLineLkx.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineLkx.LineColor))
            End If
            If Not ReferenceEquals(_DimLineLky, Nothing) Then
                _DimLineLky.LineColor = fc.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() fc.DimensionLineColor, Function() _DimLineLky.LineColor))
            End If

        End If

    End Sub

End Class
