' Draws a situation plan of HT elements and their dimension lines for one HitPosition, as child
' items of the vp_PartPicture drawing collection. Init stores the position, its special elements
' and its bearing component. The drawing is rebuilt from scratch by clearing and calling
' CreateHTElements, which happens when Modify reports a matching property change or when the
' calculation service raises Cleared or Calculated. CreateHTElements takes one of two paths
' depending on the bearing piece type: stored margin parts, or laying sections and placeholder
' elements. Each rebuild that passes its guards ends by binding dimension line colours and
' recomputing the bounds. Before Init, _SpecialElements is Nothing, so a rebuild draws nothing.
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports SellaVia.Math
Imports FentaVan.Extensions

Public Class HTElementsSituationPlan : Inherits vp_PartPicture

    Implements IHITGraphic

#Region "Fields"

    Private _Pos As HitPosition = Nothing
    ''' <summary>
    ''' Shortcut to _Pos.SpecialElements, set by Init; while it is Nothing, CreateHTElements returns
    ''' at its first guard.
    ''' </summary>
    Private _SpecialElements As HITSpecialElements
    ''' <summary>
    ''' Its Piece decides whether CreateHTElements uses the paper layout path or the section and
    ''' placeholder path.
    ''' </summary>
    Private _bearing As HitBearingBase

    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Colour bindings made by setColorAndBinding; they are disposed and dropped on every rebuild,
    ''' so bindings to cleared dimension lines do not pile up.
    ''' </summary>
    Private ReadOnly m_bindings As New List(Of Global.Hardcodet.Util.Dependencies.LambdaBinding)
#Region "Hit Stuff"
    ''' <summary>
    ''' When True, placeholder HT elements are not drawn, and on the non-paper path the laying
    ''' sections of the selection are measured. The calculation events set it, and Modify recomputes
    ''' it from the selection.
    ''' </summary>
    Private _isCalculated As Boolean = False
    Private _Calculation As ICalculation
    Private _HitSelection As IHitSelection
#End Region
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Either service may be absent: without ICalculation, nothing rebuilds on calculation events;
    ''' without IHitSelection, CreateHTElements returns before drawing.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        Me.m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        _HitSelection = m_serviceContainer.GetService(Of IHitSelection)

        _Calculation = m_serviceContainer.GetService(Of ICalculation)
        If Not _Calculation Is Nothing Then
            AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If

    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' True in HITMB program mode; dimension lines then get mouse-over and editing turned off.
    ''' </summary>
    Protected ReadOnly Property IsMBControled As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.HITMB
        End Get
    End Property
#End Region

#Region "Platte calculated"
    ''' <summary>
    ''' A cleared calculation switches back to placeholder mode and redraws.
    ''' </summary>
    Private Sub Calculation_Cleared(sender As Object, e As EventArgs)
        _isCalculated = False
        Me.Clear()
        CreateHTElements()
    End Sub

    Private Sub Calculation_Calculated(sender As Object, e As EventArgs)
        _isCalculated = True
        Me.Clear()
        CreateHTElements()
    End Sub

#End Region

#Region "Public Members"
    ''' <summary>
    ''' Only stores the position and refreshes bounds; nothing is drawn until Modify or a
    ''' calculation event calls CreateHTElements.
    ''' </summary>
    Public Sub Init(position As Project.HitPosition) Implements IHITGraphic.Init
        Me.Clear()

        _Pos = position
        _SpecialElements = _Pos.SpecialElements
        _bearing = _Pos.Bearing.GetComponent(Of HitBearingBase)
        SetBounds()
    End Sub

    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        ' Treated as calculated whenever the selection holds at least one laying section. This
        ' runs for every property name, even when no rebuild follows.
        _isCalculated = _HitSelection IsNot Nothing AndAlso _HitSelection.LayingSelectionList IsNot Nothing AndAlso _HitSelection.LayingSelectionList.Count > 0

        ' A rebuild happens for exactly "IModel", or for any name containing "Geometr", "Piece" or
        ' "HTElementPart" (case-sensitive). For example, "GeometryCase" matches "Geometr", while
        ' other names leave the drawing unchanged.
        Select Case changedProperty

            Case "IModel"
                'die gesamte Geometrie muss neu erstellt werden.
                Me.Clear()
                CreateHTElements()
                Return

            Case Else
                Dim s = changedProperty.IndexOf("Geometr")
                If s > -1 Then
                    Me.Clear()
                    CreateHTElements()
                    Return
                End If

                s = changedProperty.IndexOf("Piece")
                If s > -1 Then
                    Me.Clear()
                    CreateHTElements()
                    Return
                End If

                s = changedProperty.IndexOf("HTElementPart")
                If s > -1 Then
                    Me.Clear()
                    CreateHTElements()
                    Return
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Part of the IHITGraphic contract; it does nothing here.
    ''' </summary>
    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting

    End Sub
#End Region

#Region "Private helper methods"
    ''' <summary>
    ''' Gives a dimension line its ID and tag, and turns editing and mouse-over off in MB mode.
    ''' </summary>
    Private Sub SetDimensionalLineEditProperies(dl As vp_Dimensional_Line, id As String, tag As Object)
        dl.ID = id
        dl.allowMouseOver = Not IsMBControled
        dl.allowEdit = Not IsMBControled
        dl.Tag = tag
    End Sub

    Private Sub CreateHTElements()
        ' Requires the HT element set to exist and its HTElements flag to be True. Geometry
        ' "Case1_3" never gets HT elements drawn.
        If _SpecialElements Is Nothing OrElse _SpecialElements.HTElements Is Nothing OrElse
                Not _SpecialElements.HTElements.HTElements OrElse _Pos.Geometry.GeometryCase = "Case1_3" Then Return

        If _HitSelection Is Nothing OrElse _HitSelection.LayingSelectionList Is Nothing Then Return

        Dim lStartXMargin As Double
        Dim lStartYMargin As Double
        Dim lEndMargin As Double
        Dim l As Case2SlabGeometrie
        Dim startpoint As PointF
        Dim part As HIT.Contract.ISelectableHitElement
        Dim x As Double = 0
        Dim y As Double = 0

        ' Paper bearing path: the case methods lay out the stored XHTElementsParts and
        ' YHTElementsParts by their cumulated margins.
        If _bearing.Piece = BearingPieceType.HitBearingPaper Then 'csNormal
            Select Case _Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case6"
                    CreateHTElementPartsCase2()

                Case "Case4"
                    CreateHTElementPartsCase4()

                Case "Case5"
                    CreateHTElementPartsCase5()
                Case Else

            End Select
            ' Only HTElementDimensionLine items are matched here. The plain vp_Dimensional_Line
            ' remainder lines added by the case methods keep their defaults.
            For Each sdl As HTElementDimensionLine In Me.Collection.OfType(Of HTElementDimensionLine)()
                sdl.allowMouseOver = Not IsMBControled
                sdl.allowEdit = Not IsMBControled
                sdl.ID = "HT_DL_Margin"
            Next
        Else

            lStartXMargin = 0
            lStartYMargin = 0

            ' Distance beyond the slab length at which the horizontal measure row sits: 8 for HP
            ' and 12 otherwise, divided by 100 before it is added to metre values.
            lEndMargin = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)

            If _isCalculated Then
                l = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()

                ' x-direction sections: each HT part's centre in metres is (xStart + xEnd) / 2000,
                ' and the section start is converted from mm by /1000. The chain runs from y, the
                ' previous centre, to the new one. For example, with a section start of 0 and
                ' parts at 0–200 and 1000–1200 mm, the lines run 0→0.1 and 0.1→1.1, at height L +
                ' lEndMargin/100.
                For Each sectionX As ILayingSection In _HitSelection.LayingSelectionList.Where(Function(n) n.Direction.Equals("x"))
                    startpoint = sectionX.StartPoint
                    lStartYMargin = startpoint.X / 1000

                    For Each part In sectionX.ElementList.Where(Function(n) n.Element.Type.Contains("HT")).ToList()
                        Select Case _Pos.Geometry.GeometryCase
                            Case "Case2", "Case3", "Case4", "Case6"
                                lStartYMargin += part.xStart / 1000 + (part.xEnd - part.xStart) / 2000 - y
                                Me.AddDimensionLine(lStartYMargin, l.L(Linear.m) + lEndMargin / 100, y, l.L(Linear.m) + lEndMargin / 100)
                                y = lStartYMargin
                        End Select
                    Next
                Next

                ' Closes the horizontal chain from the last centre to the slab width B. For Case5
                ' the loop draws nothing, so this line spans 0→B.
                Me.AddDimensionLine(l.B(Linear.m), l.L(Linear.m) + lEndMargin / 100, y, l.L(Linear.m) + lEndMargin / 100)

                lStartXMargin = 0
                lStartYMargin = 0
                ' y-direction sections work the same way, but only Case4 draws them, as vertical
                ' lines at x = 0. Here x holds the previous y coordinate.
                For Each sectionY As ILayingSection In _HitSelection.LayingSelectionList.Where(Function(n) n.Direction.Equals("y"))
                    startpoint = sectionY.StartPoint
                    lStartXMargin = startpoint.Y / 1000

                    For Each part In sectionY.ElementList.Where(Function(n) n.Element.Type.Contains("HT")).ToList()
                        Select Case _Pos.Geometry.GeometryCase
                            Case "Case4"
                                lStartXMargin += part.xStart / 1000 + (part.xEnd - part.xStart) / 2000 - x

                                Me.AddDimensionLine(0, lStartXMargin, 0, x)
                                x = lStartXMargin
                        End Select
                    Next
                Next
                ' Closes the vertical chain from the last centre up to the slab length L.
                Me.AddDimensionLine(0, l.L(Linear.m), 0, x)
            Else

                ' Reused as the placeholder element width: 10 for HP and 15 otherwise, divided by
                ' 100.
                lStartYMargin = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 10, 15)

                Select Case _Pos.Geometry.GeometryCase
                    Case "Case2", "Case3", "Case6"
                        Dim s2 As Case2SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()

                        ' One placeholder at mid-width on the slab edge, split into two half-width
                        ' measures. For example, with B = 4, L = 5 and HP, the element sits at (2,
                        ' 5) and the lines run 0→2 and 2→4 at y = 5.08.
                        Me.AddDummyHTElement(s2.B(Linear.m) / 2, s2.L(Linear.m), lStartYMargin / 100, lEndMargin / 100)
                        Me.AddDimensionLine(s2.B(Linear.m) / 2, s2.L(Linear.m) + lEndMargin / 100, 0, s2.L(Linear.m) + lEndMargin / 100)
                        Me.AddDimensionLine(s2.B(Linear.m), s2.L(Linear.m) + lEndMargin / 100, s2.B(Linear.m) / 2, s2.L(Linear.m) + lEndMargin / 100)

                    Case "Case4"
                        Dim s4 As Case4SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()

                        Me.AddDummyHTElement(s4.B(Linear.m) / 2, s4.L(Linear.m), lStartYMargin / 100, lEndMargin / 100)
                        Me.AddDimensionLine(s4.B(Linear.m) / 2, s4.L(Linear.m) + lEndMargin / 100, 0, s4.L(Linear.m) + lEndMargin / 100)
                        Me.AddDimensionLine(s4.B(Linear.m), s4.L(Linear.m) + lEndMargin / 100, s4.B(Linear.m) / 2, s4.L(Linear.m) + lEndMargin / 100)

                        ' Case4 also gets a placeholder rotated by 90 degrees at x = 0 and half
                        ' the length, measured 0→L/2 and L/2→L.
                        Me.AddDummyHTElement(0, s4.L(Linear.m) / 2, lStartYMargin / 100, lEndMargin / 100, 90)
                        Me.AddDimensionLine(0, s4.L(Linear.m) / 2, 0, 0)
                        Me.AddDimensionLine(0, s4.L(Linear.m), 0, s4.L(Linear.m) / 2)

                    Case "Case5"

                        ' This line is never added to the collection; it exists only so its Height
                        ' can raise the Case5 measure above the element.
                        Dim dl As New HTElementDimensionLine(Me.Viewport)
                        Dim s5 As Case5SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()

                        ' Case5: a horizontal placeholder centred on B − Lkx at y = Lky, and a
                        ' rotated one at x = B − Lkx midway between Lky and L.
                        Me.AddDummyHTElement((s5.B(Linear.m) - s5.Lkx(Linear.m)) / 2, s5.Lky(Linear.m), lStartYMargin / 100, lEndMargin / 100)
                        Me.AddDimensionLine((s5.B(Linear.m) - s5.Lkx(Linear.m)) / 2, s5.Lky(Linear.m) + lEndMargin / 100 + dl.Height, 0, s5.Lky(Linear.m) + lEndMargin / 100 + dl.Height)

                        Me.AddDummyHTElement(s5.B(Linear.m) - s5.Lkx(Linear.m), s5.Lky(Linear.m) + (s5.L(Linear.m) - s5.Lky(Linear.m)) / 2, lStartYMargin / 100, lEndMargin / 100, 90)
                        Me.AddDimensionLine(s5.B(Linear.m) - s5.Lkx(Linear.m), s5.Lky(Linear.m) + (s5.L(Linear.m) - s5.Lky(Linear.m)) / 2, s5.B(Linear.m) - s5.Lkx(Linear.m), s5.Lky(Linear.m))

                End Select
            End If
        End If

        ' Every rebuild that passes the guards recolours the lines and recomputes the bounds,
        ' whichever branch drew them.
        setColorAndBinding()
        Me.SetBounds()
    End Sub


    ''' <summary>
    ''' Parts are placed at cumulated margins along the x edge at y = L + lEndMargin/100. For
    ''' example, with margins of 1.0 and 1.5 m, the lines run 0→1.0 and 1.0→2.5. Placeholders are
    ''' drawn only while not calculated.
    ''' </summary>
    Private Sub CreateHTElementPartsCase2()
        Dim s2 As Case2SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        Dim lStartMargin As Double = 0
        Dim lStartYMargin As Double = 0
        Dim startYMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 10, 15)
        Dim lEndMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)

        Dim y = s2.L(Linear.m) + lEndMargin / 100.0
        For Each part As HTElementPart In _Pos.SpecialElements.HTElements.XHTElementsParts
            lStartMargin += part.Margin(Linear.m)
            If Not _isCalculated Then
                Me.AddDummyHTElement(lStartMargin, s2.L(Linear.m), startYMargin / 100, lEndMargin / 100)
            End If
            Me.AddDimensionLine(lStartMargin, y, lStartYMargin, y, part)
            lStartYMargin = lStartMargin
        Next

        If _Pos.SpecialElements.HTElements.XHTElementsParts.Count > 0 Then
            ' Remainder measure from the last cumulated position to B. It is raised by 2 line
            ' heights, matching the 2-height offset that AddDimensionLine always applies on the
            ' paper path, so it stays in the same row as the part lines.
            Dim dl As New vp_Dimensional_Line(Me.Viewport)
            Me.Add(dl)
            dl.SetValue(s2.B(Linear.m), y + 2 * dl.Height, lStartYMargin, y + 2 * dl.Height, String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Same x-edge layout as Case2, followed by a second chain of YHTElementsParts up the x = 0
    ''' edge with rotated placeholders.
    ''' </summary>
    Private Sub CreateHTElementPartsCase4()
        Dim s4 As Case4SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        Dim lStartMargin As Double = 0
        Dim lStartYMargin As Double = 0
        Dim startYMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 10, 15)
        Dim lEndMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)
        Dim part As HTElementPart

        Dim y = s4.L(Linear.m) + lEndMargin / 100.0
        For Each part In _Pos.SpecialElements.HTElements.XHTElementsParts
            lStartMargin += part.Margin(Linear.m)
            If Not _isCalculated Then
                Me.AddDummyHTElement(lStartMargin, s4.L(Linear.m), startYMargin / 100, lEndMargin / 100)
            End If
            Me.AddDimensionLine(lStartMargin, y, lStartYMargin, y, part)
            lStartYMargin = lStartMargin
        Next


        If _Pos.SpecialElements.HTElements.XHTElementsParts.Count > 0 Then
            Dim dl As New vp_Dimensional_Line(Me.Viewport)
            Me.Add(dl)
            dl.SetValue(s4.B(Linear.m), y + 2 * dl.Height, lStartYMargin, y + 2 * dl.Height, String.Empty)
        End If

        lStartMargin = 0
        lStartYMargin = 0
        For Each part In _Pos.SpecialElements.HTElements.YHTElementsParts
            lStartMargin += part.Margin(Linear.m)
            If Not _isCalculated Then
                Me.AddDummyHTElement(0, lStartMargin, startYMargin / 100, lEndMargin / 100, 90)
            End If
            Me.AddDimensionLine(0, lStartMargin, 0, lStartYMargin, part)
            lStartYMargin = lStartMargin
        Next


        ' Vertical remainder from the last cumulated position to L at x = −2 line heights, level
        ' with the part lines, which AddDimensionLine shifts left by the same amount.
        If _Pos.SpecialElements.HTElements.YHTElementsParts.Count > 0 Then
            Dim dl As New vp_Dimensional_Line(Me.Viewport)
            Me.Add(dl)
            dl.SetValue(-2 * dl.Height, s4.L(Linear.m), -2 * dl.Height, lStartYMargin, String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' The x parts are chained along y = Lky starting from 0. The y parts are chained along x = B −
    ''' Lkx starting from Lky rather than 0. Unlike Case2 and Case4, no remainder lines are added.
    ''' </summary>
    Private Sub CreateHTElementPartsCase5()
        Dim s5 As Case5SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        Dim lStartMargin As Double = 0
        Dim lStartYMargin As Double = 0
        Dim part As HTElementPart

        For Each part In _Pos.SpecialElements.HTElements.XHTElementsParts
            Dim startYMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 10, 15)
            Dim lEndMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)
            lStartMargin += part.Margin(Linear.m)
            If Not _isCalculated Then
                Me.AddDummyHTElement(lStartMargin, s5.Lky(Linear.m), startYMargin / 100, lEndMargin / 100)
            End If
            Me.AddDimensionLine(lStartMargin, s5.Lky(Linear.m), lStartYMargin, s5.Lky(Linear.m), part)
            lStartYMargin = lStartMargin
        Next

        lStartMargin = s5.Lky(Linear.m)
        lStartYMargin = s5.Lky(Linear.m)
        For Each part In _Pos.SpecialElements.HTElements.YHTElementsParts
            Dim startYMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 10, 15)
            Dim lEndMargin As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)
            lStartMargin += part.Margin(Linear.m)
            If Not _isCalculated Then
                Me.AddDummyHTElement(s5.B(Linear.m) - s5.Lkx(Linear.m), lStartMargin, startYMargin / 100, lEndMargin / 100, 90)
            End If
            Me.AddDimensionLine(s5.B(Linear.m) - s5.Lkx(Linear.m), lStartMargin, s5.B(Linear.m) - s5.Lkx(Linear.m), lStartYMargin, part)
            lStartYMargin = lStartMargin
        Next

    End Sub

    ''' <summary>
    ''' Adds a placeholder HT element, sizes it, then rotates it about its insert point; 90 gives
    ''' the vertical orientation.
    ''' </summary>
    Private Sub AddDummyHTElement(x As Double, y As Double, width As Double, len As Double, Optional rotation As Double = 0)
        Dim ht As New HTElementPlan(Me.Viewport)

        Me.Add(ht)
        ht.SetValue(x, y, width, len)
        ht.Drive(ht.InsertPoint, rotation)
    End Sub

    Private Function AddDimensionLine(startX As Double, startY As Double, endX As Double, endY As Double, Optional part As HTElementPart = Nothing) As HTElementDimensionLine
        Return AddDimensionLine(New System.Windows.Point(startX, startY), New System.Windows.Point(endX, endY), part)
    End Function

    ''' <summary>
    ''' Horizontal lines (start and end at equal Y) are pushed up by the offset, and all others are
    ''' pushed left by it. Direction is True when the start lies above the end.
    ''' </summary>
    Private Function AddDimensionLine(startPoint As System.Windows.Point, endPoint As System.Windows.Point, Optional part As HTElementPart = Nothing) As HTElementDimensionLine
        Dim dl As New HTElementDimensionLine(Me.Viewport) With {.Tag = part}
        Me.Add(dl)
        Dim v = startPoint - endPoint
        Dim direction As Boolean = v.Y > 0
        Dim bearing As Project.HitBearingBase = CType(_Pos.Bearing.GetComponent(Of Project.HitBearingBase)(), Project.HitBearingBase)

        Dim offset As Double = 0

        'Falls die HT Elemente kollidieren, muss der Abstand des Maßes vergrößert werden
        If bearing.Piece = Project.BearingPieceType.HitBearingPaper Then 'csNormal
            offset = dl.Height * 2
        Else
            Select Case _Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case6"
                    If bearing.NotchStart(Linear.mm) > 1 Or bearing.NotchEnd(Linear.mm) > 1 Then
                        offset = dl.Height * 2
                    End If
                Case "Case4"
                    If (Not direction AndAlso bearing.NotchEnd(Linear.mm) > 1) Or (direction AndAlso bearing.NotchStart(Linear.mm) > 1) Then
                        offset = dl.Height * 2
                    End If
                Case "Case5"
                    If (direction AndAlso bearing.NotchEnd(Linear.mm) > 1) Or (Not direction AndAlso bearing.NotchStart(Linear.mm) > 1) Then
                        offset = dl.Height * 2
                    End If
            End Select
        End If

        If v.Y = 0 Then
            dl.SetValue(startPoint.X, startPoint.Y + offset, endPoint.X, endPoint.Y + offset, String.Empty)
        Else
            dl.SetValue(startPoint.X - offset, startPoint.Y, endPoint.X - offset, endPoint.Y, String.Empty)
        End If

        Return dl
    End Function

    ''' <summary>
    ''' The bounds are the union of all child bounds, seeded from the first item. An empty drawing
    ''' gets a zero rectangle.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        If Me.Collection.Count = 0 Then
            mBounds.X = 0
            mBounds.Y = 0
            mBounds.Width = 0
            mBounds.Height = 0
            Exit Sub
        End If

        mBounds.X = Me.Collection(0).Bounds.X
        mBounds.Y = Me.Collection(0).Bounds.Y
        Dim maxX As Double = mBounds.X
        Dim maxY As Double = mBounds.Y

        Dim item As vp_ViewBase
        For i As Integer = 0 To Me.Collection.Count - 1
            item = Me.Collection(i)
            mBounds.X = Math.Min(item.Bounds.X, mBounds.X)
            mBounds.Y = Math.Min(item.Bounds.Y, mBounds.Y)
            maxX = Math.Max(item.Bounds.X + item.Bounds.Width, maxX)
            maxY = Math.Max(item.Bounds.Y + item.Bounds.Height, maxY)
        Next

        mBounds.Width = CSng(maxX - mBounds.X)
        mBounds.Height = CSng(maxY - mBounds.Y)
    End Sub


    ''' <summary>
    ''' Matches vp_Dimensional_Line and any subclass. The current colour is applied immediately, and
    ''' a one-way binding keeps it following later changes. Without a ColorProxyController, the old
    ''' bindings are still disposed and nothing is coloured.
    ''' </summary>
    Private Sub setColorAndBinding()
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        Dim cp = m_serviceContainer.GetService(Of ColorProxyController)()
        If Not cp Is Nothing Then
            For index = 0 To Me.Collection.Count - 1
                Dim item As vp_ViewBase = Me.Collection(index)
                If GetType(vp_Dimensional_Line).IsAssignableFrom(item.GetType) Then
                    Dim dl As vp_Dimensional_Line = CType(item, vp_Dimensional_Line)
                    dl.LineColor = cp.DimensionLineColor
                    m_bindings.Add(Global.Hardcodet.Util.Dependencies.LambdaBinding.BindOneWay(Function() cp.DimensionLineColor, Function() dl.LineColor))
                End If
            Next
        End If
    End Sub
#End Region


End Class
