' Draws the bearing strip along the slab edges of one position in a plan view, together with
' dimension lines that show the gaps and lengths of the bearing parts and mark their error limits.
' Init stores the position and resolves its bearing component but draws nothing. Modify first
' recomputes the insulation offset and then, for geometry, piece, bearing-part, insulating-width
' or model changes, clears the picture and rebuilds it through CreateBearings. CreateBearings
' picks a one-piece layout or one of the per-case multipiece builders from the geometry case
' string. Each rebuild ends by recoloring the dimension lines through bindings to a color service
' and by recomputing the bounds from the child graphics.
Imports FentaVan.Extensions
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' Plan graphic of a slab position's line supports, built from LineBearing strips and
''' BearingDimensionLine children added to the inherited collection.
''' </summary>
Public Class GeoPlanLineSupport
    Inherits vp_PartPicture
    Implements IHITGraphic

    ''' <summary>
    ''' Factor applied to LineWidth of any dimension line that is flagged with an error, so a line
    ''' of width 1 is drawn with width 3.
    ''' </summary>
    Protected Const ERROR_WIDTH_MULTIPLIER As Integer = 3

    ''' <summary>
    ''' Position set by Init; every builder reads its geometry, bearing and general statements, so
    ''' Modify and the builders need Init to have run first.
    ''' </summary>
    Private _Pos As HitPosition = Nothing
    ''' <summary>
    ''' Bearing component resolved from the position in Init; when it is Nothing, CreateBearings
    ''' draws nothing at all.
    ''' </summary>
    Private _Bearing As HitBearingBase
    ''' <summary>
    ''' Distance in metres between the slab edge and the bearing strip; reset by SetInsulationWidth
    ''' to 0.08, or 0.12 for the listed design codes with SP insulating width.
    ''' </summary>
    Private _InsulationWidth As Double = 0.08
    ''' <summary>
    ''' Strip thickness passed to every LineBearing, and also the offset by which the dimension
    ''' lines are moved away from the strip so they do not overlap it.
    ''' </summary>
    Private _BearingAreaHeight As Double = 0.1

    ''' <summary>
    ''' Service lookup used only to fetch the ColorProxyController when dimension lines are
    ''' recolored.
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Live color bindings of the current dimension lines; they are disposed and replaced on each
    ''' setColorAndBinding call.
    ''' </summary>
    Private ReadOnly m_bindings As New List(Of Hardcodet.Util.Dependencies.LambdaBinding)
    ''' <summary>
    ''' The container is passed through ThrowIfNull before it is stored, so it is checked once at
    ''' construction.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))
    End Sub
    ''' <summary>
    ''' True when the program runs in ModelBuilder mode; in that mode dimension lines get neither
    ''' mouse-over nor editing.
    ''' </summary>
    Protected ReadOnly Property IsMBControled As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.ModelBuilder
        End Get
    End Property

    ''' <summary>
    ''' Binds the graphic to a position; the old children are cleared and bounds are recomputed, but
    ''' no bearing is drawn until Modify is called.
    ''' </summary>
    Public Sub Init(position As HIT.Project.HitPosition) Implements IHITGraphic.Init
        ' Clearing before switching positions keeps children of a former position from surviving
        ' into the new bounds.
        Clear()
        _Pos = position
        ' GetComponent is asked for a HitBearingBase; the multipiece builders later narrow this
        ' value to the case-specific bearing type.
        _Bearing = _Pos.Bearing.GetComponent(Of HitBearingBase)
        ' With the collection just cleared, this resets the bounds to an empty rectangle at the
        ' origin.
        SetBounds()
    End Sub

    ''' <summary>
    ''' Printing initialization is not used by this graphic; the specification is ignored.
    ''' </summary>
    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting

    End Sub

    ''' <summary>
    ''' Rebuilds the drawing when the changed property name points to geometry, pieces, bearing
    ''' parts, insulating width or the model; any other name only refreshes the insulation offset.
    ''' </summary>
    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        ' Runs before the rebuild so that the new bearing strips use the current offset; it reads
        ' _Pos, so Init must have been called.
        SetInsulationWidth()

        ' "IModel" is matched exactly, while the other names are matched as substrings, so
        ' "GeometryCase" or "BearingPartCount" would also trigger a rebuild; changedProperty must
        ' not be Nothing, since IndexOf is called on it.
        Select Case changedProperty
            Case "IModel"
                Clear()
                CreateBearings()
            Case Else
                ' IndexOf returns -1 when the text is absent, so any name containing "Geometr"
                ' qualifies, whatever it ends with.
                If changedProperty.IndexOf("Geometr") > -1 Then
                    Clear()
                    CreateBearings()
                ElseIf changedProperty.IndexOf("Piece") > -1 Then
                    Clear()
                    CreateBearings()
                ElseIf changedProperty.IndexOf("BearingPart") > -1 Then
                    Clear()
                    CreateBearings()
                ElseIf changedProperty.Contains("InsulatingWidth") Then
                    Clear()
                    CreateBearings()
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Gives a dimension line the ID that names its meaning, such as a gap or a length along one
    ''' edge, and a tag holding the bearing part's hash code, which links the line back to the part
    ''' it measures.
    ''' </summary>
    Private Sub SetDimensionalLineEditProperies(dl As vp_Dimensional_Line, id As String, tag As Object)
        dl.ID = id
        ' Both mouse-over and editing are disabled together in ModelBuilder mode and enabled
        ' otherwise.
        dl.allowMouseOver = Not IsMBControled
        dl.allowEdit = Not IsMBControled
        dl.Tag = tag
    End Sub

    ''' <summary>
    ''' Case 2 multipiece layout: the X bearing parts are laid out one after another along the edge
    ''' at height L plus the insulation offset, each with a gap line and a length line, and a
    ''' closing line from the last part to width B.
    ''' </summary>
    Private Sub CreateBearingsMultipieceCase2()

        Dim Bearing As LineBearing
        Dim DimensionLine As BearingDimensionLine

        ' Narrowing assignment; at run time _Bearing has to be a HitBearingCase2, as
        ' CreateBearings only calls this builder for "Case2".
        Dim b As HitBearingCase2 = _Bearing
        Dim geo2 As Case2SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
        ' l0 runs along the edge: each part's x0 is added as the gap after the previous part's
        ' end, then its length l, so the parts are positioned relative to each other, not
        ' absolutely.
        Dim l0 As Double = 0.0
        Dim lprev As Double = 0.0
        Dim ypos As Double = 0.0
        Dim prevError As Boolean = False
        Dim prevMaxError As Linear = Nothing

        For i As Integer = 0 To b.XBearingParts.Count - 1
            With b.XBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                ' lprev keeps the end of the previous part (or 0.0 for the first part), which is
                ' the start of this part's gap line.
                lprev = l0
                ' Moves from the previous part's end to this part's start by adding the gap.
                l0 += .x0(Linear.m)
                ' Recomputed each pass because ypos is later raised by the strip height for the
                ' dimension lines.
                ypos = geo2.L(Linear.m) + _InsulationWidth
                ' The bearing runs from the start l0 to l0 + l on a horizontal line, drawn with
                ' the strip thickness and the part's own support.
                Bearing.SetValue(l0, ypos, l0 + .l(Linear.m), ypos, _BearingAreaHeight, .Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                ' Lifts the dimension lines one strip thickness above the bearing so they sit
                ' beside the strip rather than on it.
                ypos += _BearingAreaHeight
                ' Gap line from the previous end back to this start; the points are given end
                ' first, as in every dimension line here.
                DimensionLine.SetValue(l0, ypos, lprev, ypos, "")
                ' Tagged "Bearing_dB" so that the gap line of this part can be told apart from its
                ' length line, which gets "Bearing_B".
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dB", b.XBearingParts(i).GetHashCode)

                ' When a part has no Errors object, its lines keep their defaults and prevError is
                ' not updated either, so the previous part's right-side state carries over to the
                ' next gap.
                If .Errors IsNot Nothing Then
                    ' A gap is wrong if the previous part's right side failed or this part's left
                    ' side failed, as both sides bound the same gap.
                    DimensionLine.HasErrors = prevError OrElse Not .Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        ' Infinity is the neutral value for the Min below, so a side that is not
                        ' at fault never lowers the limit.
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not .Errors.IsLeftOk Then
                            maxl = .Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        ' The smaller of the two maxima is shown; with a left maximum of 0.3 and a
                        ' previous right maximum of 0.25, the limit becomes 0.25, and with only
                        ' the previous side failing the result is that side's maximum.
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        ' The thicker stroke makes the faulty line stand out in the plan.
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        ' A fresh empty limit replaces the former one when the gap is fine.
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                ' Second line of the pair: the length of the bearing part itself, on the same
                ' raised height as the gap line.
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                ' Points are again given end first: from l0 + l back to l0.
                DimensionLine.SetValue(l0 + .l(Linear.m), ypos, l0, ypos, "")


                If .Errors IsNot Nothing Then
                    ' The length line is flagged only by IsLengthError; when flagged, its limit is
                    ' the minimum length the part must reach.
                    DimensionLine.HasErrors = .Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = .Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX

                    End If
                End If

                ' The ID and tag are set after the error handling, on the length line.
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_B", b.XBearingParts(i).GetHashCode)

                ' The right-side state of this part is stored for the gap line of the next part
                ' and for the closing line after the loop.
                If .Errors IsNot Nothing Then
                    prevError = Not .Errors.IsRightOk
                    If prevError Then
                        prevMaxError = .Errors.GetResonsibleRightMax
                    End If
                End If
                ' Advances l0 to this part's end, which the next part's gap starts from.
                l0 += .l(Linear.m)

            End With
        Next

        ' The closing line measures the margin from the last part's end to the slab width B; it is
        ' only drawn when at least one part exists.
        If b.XBearingParts.Count > 0 Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)
            ' The closing margin reacts to the mouse only when it is faulty, so a valid closing
            ' margin stays passive.
            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then

                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

            End If

            ' Runs from width B back to the last end l0 at the height of the last dimension lines.
            DimensionLine.SetValue(geo2.B(Linear.m), ypos, l0, ypos, "")

        End If
        ' Dimension lines are recolored here, and again in CreateBearings after this builder
        ' returns.
        setColorAndBinding()
    End Sub

    ''' <summary>
    ''' Case 3 multipiece layout: X parts along the edge at height L as in case 2, then Y parts up
    ''' the left edge, each with a mirrored copy of its bearing.
    ''' </summary>
    Private Sub CreateBearingsMultipieceCase3()

        Dim Bearing As LineBearing
        Dim DimensionLine As BearingDimensionLine

        Dim b As HitBearingCase3 = _Bearing
        Dim geo2 As Case2SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
        Dim y0 As Double = 0.0
        Dim yprev As Double = 0.0
        Dim xpos As Double = 0.0
        Dim prevError As Boolean = False
        Dim prevMaxError As Linear = Nothing

        For i As Integer = 0 To b.XBearingParts.Count - 1
            With b.XBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                yprev = y0
                y0 = y0 + b.XBearingParts(i).x0(Linear.m)
                xpos = geo2.L(Linear.m) + _InsulationWidth
                Bearing.SetValue(y0, xpos, y0 + b.XBearingParts(i).l(Linear.m), xpos, _BearingAreaHeight, b.XBearingParts(i).Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                xpos += _BearingAreaHeight
                DimensionLine.SetValue(y0, xpos, yprev, xpos, "")
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dB", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = prevError OrElse Not b.XBearingParts(i).Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not b.XBearingParts(i).Errors.IsLeftOk Then
                            maxl = b.XBearingParts(i).Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                DimensionLine.SetValue(y0 + b.XBearingParts(i).l(Linear.m), xpos, y0, xpos, "")

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = b.XBearingParts(i).Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = b.XBearingParts(i).Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX
                    End If
                End If

                SetDimensionalLineEditProperies(DimensionLine, "Bearing_B", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    prevError = Not b.XBearingParts(i).Errors.IsRightOk
                    If prevError Then
                        prevMaxError = b.XBearingParts(i).Errors.GetResonsibleRightMax
                    End If
                End If

                y0 += b.XBearingParts(i).l(Linear.m)
            End With
        Next

        If (b.XBearingParts.Count > 0) Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)
            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then
                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX
            End If

            DimensionLine.SetValue(geo2.B(Linear.m), xpos, y0, xpos, "")
        End If

        ' The X state is reset so that the first Y gap is not marked because of the last X part's
        ' right side.
        xpos = 0.0
        prevError = False
        prevMaxError = Nothing

        ' x0 runs up the left edge in the same gap-then-length way as l0 runs along the X edge.
        Dim x0 As Double = 0.0
        Dim xprev As Double
        ' In this loop the names are swapped: y0 holds the constant first coordinate left of the
        ' slab at minus the insulation offset, and x0 the running second coordinate.
        For i As Integer = 0 To b.YBearingParts.Count - 1
            With b.YBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                xprev = x0
                x0 = x0 + b.YBearingParts(i).x0(Linear.m)
                ' The Y strip lies at minus the insulation offset, so it is placed outside the
                ' slab by the same distance as the X strip.
                y0 = -_InsulationWidth
                Bearing.SetValue(y0, x0, y0, x0 + b.YBearingParts(i).l(Linear.m), _BearingAreaHeight, b.YBearingParts(i).Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                y0 -= _BearingAreaHeight
                ' Dimension lines of the Y parts move one strip thickness further out, to minus
                ' offset minus strip height.
                DimensionLine.SetValue(y0, x0, y0, xprev, "")
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dL", b.YBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = prevError OrElse Not b.YBearingParts(i).Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not b.YBearingParts(i).Errors.IsLeftOk Then
                            maxl = b.YBearingParts(i).Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                DimensionLine.SetValue(y0, x0 + b.YBearingParts(i).l(Linear.m), y0, x0, "")

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = b.YBearingParts(i).Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = b.YBearingParts(i).Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX

                    End If
                End If

                SetDimensionalLineEditProperies(DimensionLine, "Bearing_L", b.YBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    prevError = Not b.YBearingParts(i).Errors.IsRightOk
                    If prevError Then
                        prevMaxError = b.YBearingParts(i).Errors.GetResonsibleRightMax
                    End If
                End If

                x0 = x0 + b.YBearingParts(i).l(Linear.m)

                ' Clone copies the finished Y bearing; the copy is mirrored about the point at
                ' half of width B on the first axis with angle 90, so each Y part is drawn twice.
                Bearing = Bearing.Clone
                Add(Bearing)
                Bearing.Mirror(New vp_Point(geo2.B(Linear.m) / 2, 0), 90)

            End With
        Next

        ' The closing Y line runs from the last part's end to length L.
        If (b.YBearingParts.Count > 0) Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)
            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then
                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX
            End If

            ' y0 here is still the outer dimension position set in the last pass.
            DimensionLine.SetValue(y0, geo2.L(Linear.m), y0, x0, "")
        End If
        setColorAndBinding()
    End Sub

    ''' <summary>
    ''' Case 4 multipiece layout: the same X edge as case 2 plus Y parts on the left edge, without
    ''' mirrored copies.
    ''' </summary>
    Private Sub CreateBearingsMultipieceCase4()
        Dim Bearing As LineBearing
        Dim DimensionLine As BearingDimensionLine

        Dim b As HitBearingCase4 = _Bearing
        Dim geo4 As Case4SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
        Dim y0 As Double = 0.0
        Dim yprev As Double = 0.0
        Dim xpos As Double = 0.0
        Dim prevError As Boolean = False
        Dim prevMaxError As Linear = Nothing

        For i As Integer = 0 To b.XBearingParts.Count - 1
            With b.XBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                yprev = y0
                y0 = y0 + b.XBearingParts(i).x0(Linear.m)
                xpos = geo4.L(Linear.m) + _InsulationWidth
                Bearing.SetValue(y0, xpos, y0 + b.XBearingParts(i).l(Linear.m), xpos, _BearingAreaHeight, b.XBearingParts(i).Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                xpos += _BearingAreaHeight
                DimensionLine.SetValue(y0, xpos, yprev, xpos, "")
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dB", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = prevError OrElse Not b.XBearingParts(i).Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not b.XBearingParts(i).Errors.IsLeftOk Then
                            maxl = b.XBearingParts(i).Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                DimensionLine.SetValue(y0 + b.XBearingParts(i).l(Linear.m), xpos, y0, xpos, "")

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = b.XBearingParts(i).Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = b.XBearingParts(i).Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX

                    End If
                End If
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_B", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    prevError = Not b.XBearingParts(i).Errors.IsRightOk
                    If prevError Then
                        prevMaxError = b.XBearingParts(i).Errors.GetResonsibleRightMax
                    End If
                End If

                y0 = y0 + b.XBearingParts(i).l(Linear.m)
            End With
        Next

        If (b.XBearingParts.Count > 0) Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)
            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then
                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX
            End If

            DimensionLine.SetValue(geo4.B(Linear.m), xpos, y0, xpos, "")
        End If

        ' The Y pass starts with fresh error state and from 0.0, independent of the X pass.
        xpos = 0.0
        prevError = False
        prevMaxError = Nothing

        Dim x0 As Double = 0.0
        Dim xprev As Double
        ' Same as the case 3 Y loop: y0 is the fixed position left of the slab and x0 the running
        ' position up the edge.
        For i As Integer = 0 To b.YBearingParts.Count - 1
            With b.YBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                xprev = x0
                x0 = x0 + b.YBearingParts(i).x0(Linear.m)
                y0 = -_InsulationWidth
                Bearing.SetValue(y0, x0, y0, x0 + b.YBearingParts(i).l(Linear.m), _BearingAreaHeight, b.YBearingParts(i).Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                y0 -= _BearingAreaHeight
                DimensionLine.SetValue(y0, x0, y0, xprev, "")
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dL", b.YBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = prevError OrElse Not b.YBearingParts(i).Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not b.YBearingParts(i).Errors.IsLeftOk Then
                            maxl = b.YBearingParts(i).Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                DimensionLine.SetValue(y0, x0 + b.YBearingParts(i).l(Linear.m), y0, x0, "")

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = b.YBearingParts(i).Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = b.YBearingParts(i).Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX

                    End If
                End If
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_L", b.YBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    prevError = Not b.YBearingParts(i).Errors.IsRightOk
                    If prevError Then
                        prevMaxError = b.YBearingParts(i).Errors.GetResonsibleRightMax
                    End If
                End If

                x0 = x0 + b.YBearingParts(i).l(Linear.m)

            End With
        Next

        ' The closing Y line runs from the last part's end to length L; its y0 is the dimension
        ' position of the last pass.
        If (b.YBearingParts.Count > 0) Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)
            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then
                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX
            End If

            DimensionLine.SetValue(y0, geo4.L(Linear.m), y0, x0, "")
        End If
        setColorAndBinding()
    End Sub

    ''' <summary>
    ''' Case 5 multipiece layout: the X edge lies at height Lky plus offset and ends at B minus Lkx
    ''' minus offset, and the Y edge runs up the vertical line at that end, starting at height Lky
    ''' plus offset.
    ''' </summary>
    Private Sub CreateBearingsMultipieceCase5()
        Dim Bearing As LineBearing
        Dim DimensionLine As BearingDimensionLine

        Dim b As HitBearingCase5 = _Bearing
        Dim geo5 As Case5SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
        Dim y0 As Double = 0.0
        Dim yprev As Double = 0.0
        Dim xpos As Double = 0.0
        Dim prevError As Boolean = False
        Dim prevMaxError As Linear = Nothing

        For i As Integer = 0 To b.XBearingParts.Count - 1
            With b.XBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                yprev = y0
                y0 = y0 + b.XBearingParts(i).x0(Linear.m)
                ' Lky replaces L as the height of the X edge in this case.
                xpos = geo5.Lky(Linear.m) + _InsulationWidth
                Bearing.SetValue(y0, xpos, y0 + b.XBearingParts(i).l(Linear.m), xpos, _BearingAreaHeight, b.XBearingParts(i).Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                xpos += _BearingAreaHeight
                DimensionLine.SetValue(y0, xpos, yprev, xpos, "")
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dB", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = prevError OrElse Not b.XBearingParts(i).Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not b.XBearingParts(i).Errors.IsLeftOk Then
                            maxl = b.XBearingParts(i).Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                DimensionLine.SetValue(y0 + b.XBearingParts(i).l(Linear.m), xpos, y0, xpos, "")

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = b.XBearingParts(i).Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = b.XBearingParts(i).Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX

                    End If
                End If
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_B", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    prevError = Not b.XBearingParts(i).Errors.IsRightOk
                    If prevError Then
                        prevMaxError = b.XBearingParts(i).Errors.GetResonsibleRightMax
                    End If
                End If

                y0 = y0 + b.XBearingParts(i).l(Linear.m)
            End With
        Next


        If (b.XBearingParts.Count > 0) Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)
            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then
                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX
            End If

            ' The X closing line ends at the point where the Y edge stands, not at B.
            DimensionLine.SetValue(geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, xpos, y0, xpos, "")
        End If


        ' The Y parts start at the height of the X edge, so their first gap is measured from
        ' there.
        xpos = geo5.Lky(Linear.m) + _InsulationWidth
        prevError = False
        prevMaxError = Nothing

        ' With Lky 1.5 and offset 0.08, x0 starts at 1.58, and a first part with x0 0.2 begins at
        ' 1.78.
        Dim x0 As Double = xpos
        Dim xprev As Double
        For i As Integer = 0 To b.YBearingParts.Count - 1
            With b.YBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                xprev = x0
                x0 = x0 + b.YBearingParts(i).x0(Linear.m)
                ' The Y strip stands at B minus Lkx minus offset, the same place where the X
                ' closing line ends.
                y0 = geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth
                Bearing.SetValue(y0, x0, y0, x0 + b.YBearingParts(i).l(Linear.m), _BearingAreaHeight, b.YBearingParts(i).Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                ' The Y dimension lines are drawn one strip thickness to the slab side of the Y
                ' strip, as the position is reduced.
                y0 -= _BearingAreaHeight
                DimensionLine.SetValue(y0, x0, y0, xprev, "")
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dL", b.YBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = prevError OrElse Not b.YBearingParts(i).Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not b.YBearingParts(i).Errors.IsLeftOk Then
                            maxl = b.YBearingParts(i).Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                DimensionLine.SetValue(y0, x0 + b.YBearingParts(i).l(Linear.m), y0, x0, "")

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = b.YBearingParts(i).Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = b.YBearingParts(i).Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX

                    End If
                End If
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_L", b.YBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    prevError = Not b.YBearingParts(i).Errors.IsRightOk
                    If prevError Then
                        prevMaxError = b.YBearingParts(i).Errors.GetResonsibleRightMax
                    End If
                End If

                x0 = x0 + b.YBearingParts(i).l(Linear.m)

            End With
        Next

        If (b.YBearingParts.Count > 0) Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)

            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then
                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX
            End If

            ' The closing Y line runs from the last end x0 up to length L.
            DimensionLine.SetValue(y0, geo5.L(Linear.m), y0, x0, "")
        End If
        setColorAndBinding()
    End Sub

    ''' <summary>
    ''' Case 6 multipiece layout: only the X parts along the edge at height L, laid out as in case
    ''' 2, with no Y edge.
    ''' </summary>
    Private Sub CreateBearingsMultipieceCase6()
        Dim Bearing As LineBearing
        Dim DimensionLine As BearingDimensionLine

        Dim b As HitBearingCase6 = _Bearing
        Dim geo6 As Case6SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
        Dim y0 As Double = 0.0
        Dim yprev As Double = 0.0
        Dim xpos As Double = 0.0
        Dim prevError As Boolean = False
        Dim prevMaxError As Linear = Nothing

        For i As Integer = 0 To b.XBearingParts.Count - 1
            With b.XBearingParts(i)
                Bearing = New LineBearing(Viewport)
                Add(Bearing)
                yprev = y0
                y0 = y0 + b.XBearingParts(i).x0(Linear.m)
                xpos = geo6.L(Linear.m) + _InsulationWidth
                Bearing.SetValue(y0, xpos, y0 + b.XBearingParts(i).l(Linear.m), xpos, _BearingAreaHeight, b.XBearingParts(i).Support)
                'dimensional line for selction
                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                xpos += _BearingAreaHeight
                DimensionLine.SetValue(y0, xpos, yprev, xpos, "")
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_dB", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = prevError OrElse Not b.XBearingParts(i).Errors.IsLeftOk
                    If DimensionLine.HasErrors Then
                        Dim maxl As Linear = Linear.Create(Double.PositiveInfinity)
                        Dim maxr As Linear = Linear.Create(Double.PositiveInfinity)
                        If Not b.XBearingParts(i).Errors.IsLeftOk Then
                            maxl = b.XBearingParts(i).Errors.GetResonsibleLeftMax
                        End If
                        If prevError Then
                            maxr = prevMaxError
                        End If
                        DimensionLine.ErrorLimit.ValueSI = Math.Min(maxl.ValueSI, maxr.ValueSI)
                        DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX

                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                    Else
                        DimensionLine.ErrorLimit = Linear.Create()
                    End If
                End If

                DimensionLine = New BearingDimensionLine(Viewport)
                Add(DimensionLine)
                DimensionLine.SetValue(y0 + b.XBearingParts(i).l(Linear.m), xpos, y0, xpos, "")

                If .Errors IsNot Nothing Then
                    DimensionLine.HasErrors = b.XBearingParts(i).Errors.IsLengthError
                    If DimensionLine.HasErrors Then
                        DimensionLine.ErrorLimit.ValueSI = b.XBearingParts(i).Errors.LengthErrorMin.ValueSI
                        DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                        DimensionLine.ErrorMessageFormat = My.Resources.TheBearingLengthHasToBeAtLeastX

                    End If
                End If
                SetDimensionalLineEditProperies(DimensionLine, "Bearing_B", b.XBearingParts(i).GetHashCode)

                If .Errors IsNot Nothing Then
                    prevError = Not b.XBearingParts(i).Errors.IsRightOk
                    If prevError Then
                        prevMaxError = b.XBearingParts(i).Errors.GetResonsibleRightMax
                    End If
                End If

                y0 = y0 + b.XBearingParts(i).l(Linear.m)
            End With
        Next

        If (b.XBearingParts.Count > 0) Then

            DimensionLine = New BearingDimensionLine(Viewport)
            Add(DimensionLine)
            DimensionLine.allowMouseOver = prevError
            DimensionLine.HasErrors = prevError
            If (prevError) Then
                DimensionLine.ErrorLimit = prevMaxError

                DimensionLine.LineWidth *= ERROR_WIDTH_MULTIPLIER
                DimensionLine.ErrorMessageFormat = My.Resources.TheMaximumValueForThisBearingMarginEqualsX
            End If

            ' Closes the X edge at width B, as in case 2.
            DimensionLine.SetValue(geo6.B(Linear.m), xpos, y0, xpos, "")
        End If
        setColorAndBinding()
    End Sub

    ''' <summary>
    ''' Builds the bearing strips and dimension lines for the current position; does nothing when no
    ''' bearing component was found.
    ''' </summary>
    Private Sub CreateBearings()
        If (_Bearing IsNot Nothing) Then
            ' One-piece bearings are drawn here from the notch values; every other piece type goes
            ' to the per-case multipiece builders.
            If _Bearing.Piece = BearingPieceType.OnePiece Then

                ' Negative notches are clamped to 0, so a notch below zero draws as if there were
                ' none.
                Dim notchStart As Double = Math.Max(_Bearing.NotchStart(Linear.m), 0.0)
                Dim notchEnd As Double = Math.Max(_Bearing.NotchEnd(Linear.m), 0.0)
                Dim NotchEndLabel As String = ""
                Dim NotchStartLabel As String = ""
                Dim OnePieceLabel As String = ""

                ' The geometry case string chooses the layout; a case not named here draws no
                ' bearing.
                Select Case _Pos.Geometry.GeometryCase
                    Case "Case2", "Case6"
                        ' Case 6 shares this layout and reads its geometry as Case2SlabGeometrie.
                        Dim geo2 As Case2SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
                        ' The strip is drawn only when the two notches leave a positive length;
                        ' with B 3.0, start 0.2 and end 0.3 it spans 0.2–2.7.
                        If (notchStart + notchEnd < geo2.B(Linear.m)) Then

                            Dim Bearing As LineBearing = New LineBearing(Viewport)
                            Add(Bearing)
                            ' Both notches shorten the single strip along the X edge at height L
                            ' plus the offset.
                            Bearing.SetValue(notchStart, geo2.L(Linear.m) + _InsulationWidth, geo2.B(Linear.m) - notchEnd, geo2.L(Linear.m) + _InsulationWidth, _BearingAreaHeight, _Bearing.OnePieceSupport)

                            ' Without any notch the strip covers the full width and needs no
                            ' dimension lines.
                            If (notchStart + notchEnd <> 0.0) Then
                                Dim DimensionLine As BearingDimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                ' Three lines cover the width: start notch 0.0–0.2, bearing
                                ' 0.2–2.7, end notch 2.7–3.0 in the example; these lines get no
                                ' ID, tag or error state.
                                DimensionLine.SetValue(notchStart, geo2.L(Linear.m) + _InsulationWidth, 0.0, geo2.L(Linear.m) + _InsulationWidth, NotchStartLabel)
                                DimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(geo2.B(Linear.m) - notchEnd, geo2.L(Linear.m) + _InsulationWidth, notchStart, geo2.L(Linear.m) + _InsulationWidth, NotchEndLabel)
                                DimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                ' Last line of the three: the end notch from B back to B minus
                                ' notchEnd.
                                DimensionLine.SetValue(geo2.B(Linear.m), geo2.L(Linear.m) + _InsulationWidth, geo2.B(Linear.m) - notchEnd, geo2.L(Linear.m) + _InsulationWidth, OnePieceLabel)
                            End If
                        End If
                    ' Case 3 uses the same one-piece layout as case 2 on its own geometry type,
                    ' with no strip on the left edge.
                    Case "Case3"
                        Dim geo3 As Case3SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
                        If (notchStart + notchEnd < geo3.B(Linear.m)) Then
                            Dim Bearing As LineBearing = New LineBearing(Viewport)
                            Add(Bearing)
                            Bearing.SetValue(notchStart, geo3.L(Linear.m) + _InsulationWidth, geo3.B(Linear.m) - notchEnd, geo3.L(Linear.m) + _InsulationWidth, _BearingAreaHeight, _Bearing.OnePieceSupport)
                            If (notchStart + notchEnd <> 0.0) Then
                                Dim DimensionLine As BearingDimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(notchStart, geo3.L(Linear.m) + _InsulationWidth, 0.0, geo3.L(Linear.m) + _InsulationWidth, NotchStartLabel)
                                DimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(geo3.B(Linear.m) - notchEnd, geo3.L(Linear.m) + _InsulationWidth, notchStart, geo3.L(Linear.m) + _InsulationWidth, NotchEndLabel)
                                DimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(geo3.B(Linear.m), geo3.L(Linear.m) + _InsulationWidth, geo3.B(Linear.m) - notchEnd, geo3.L(Linear.m) + _InsulationWidth, OnePieceLabel)
                            End If
                        End If
                    ' Case 4 can draw two one-piece strips: one along the X edge shortened only by
                    ' notchEnd, and one up the left edge shortened only by notchStart.
                    Case "Case4"
                        Dim geo4 As Case4SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
                        ' Only notchEnd is tested here, because the X strip always begins at 0.0.
                        If (notchEnd < geo4.B(Linear.m)) Then
                            Dim Bearing As LineBearing = New LineBearing(Viewport)
                            Add(Bearing)

                            'one piece bearing is only allowed for cantilever length, therefore pull it to the left geometry corner
                            Bearing.SetValue(0.0, geo4.L(Linear.m) + _InsulationWidth, geo4.B(Linear.m) - notchEnd, geo4.L(Linear.m) + _InsulationWidth, _BearingAreaHeight, _Bearing.OnePieceSupport)
                            If (notchEnd <> 0.0) Then
                                Dim DimensionLine As BearingDimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(geo4.B(Linear.m) - notchEnd, geo4.L(Linear.m) + _InsulationWidth, 0.0, geo4.L(Linear.m) + _InsulationWidth, NotchEndLabel)
                                DimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(geo4.B(Linear.m), geo4.L(Linear.m) + _InsulationWidth, geo4.B(Linear.m) - notchEnd, geo4.L(Linear.m) + _InsulationWidth, OnePieceLabel)
                            End If
                        End If

                        ' The left strip runs from notchStart up to length L at minus the
                        ' insulation offset.
                        If (notchStart < geo4.L(Linear.m)) Then
                            Dim Bearing As LineBearing = New LineBearing(Viewport)
                            Add(Bearing)
                            ' The first coordinate is constant, so this strip is vertical, outside
                            ' the slab by the insulation offset.
                            Bearing.SetValue(-_InsulationWidth, notchStart, -_InsulationWidth, geo4.L(Linear.m), _BearingAreaHeight, _Bearing.OnePieceSupport)
                            ' With a start notch, two lines show the notch from 0.0 to notchStart
                            ' and the bearing from notchStart to L.
                            If (notchStart <> 0.0) Then
                                Dim DimensionLine As BearingDimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(-_InsulationWidth, notchStart, -_InsulationWidth, 0.0, NotchStartLabel)
                                DimensionLine = New BearingDimensionLine(Viewport)
                                Add(DimensionLine)
                                DimensionLine.SetValue(-_InsulationWidth, geo4.L(Linear.m), -_InsulationWidth, notchStart, NotchEndLabel)
                            End If
                        End If

                    ' Case 5 draws a strip along the X edge at height Lky plus offset and a second
                    ' one up the vertical line at B minus Lkx minus offset, each with its own
                    ' notch.
                    Case "Case5"
                        Dim geo5 As Case5SlabGeometrie = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)
                        ' The X strip is tested against B minus Lkx, while it ends at B minus Lkx
                        ' minus the offset.
                        If (notchStart < geo5.B(Linear.m) - geo5.Lkx(Linear.m)) Then
                            Dim Bearing As LineBearing = New LineBearing(Viewport)
                            Add(Bearing)
                            ' The X strip starts after the start notch and ends where the Y strip
                            ' stands.
                            Bearing.SetValue(notchStart, geo5.Lky(Linear.m) + _InsulationWidth, geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.Lky(Linear.m) + _InsulationWidth, _BearingAreaHeight, _Bearing.OnePieceSupport)
                            ' Here the dimension lines are drawn even with a zero notch, unlike
                            ' cases 2, 3 and 4.
                            Dim DimensionLine As BearingDimensionLine = New BearingDimensionLine(Viewport)
                            Add(DimensionLine)
                            DimensionLine.SetValue(notchStart, geo5.Lky(Linear.m) + _InsulationWidth, 0.0, geo5.Lky(Linear.m) + _InsulationWidth, NotchStartLabel)
                            DimensionLine = New BearingDimensionLine(Viewport)
                            Add(DimensionLine)
                            DimensionLine.SetValue(geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.Lky(Linear.m) + _InsulationWidth, notchStart, geo5.Lky(Linear.m) + _InsulationWidth, NotchEndLabel)
                        End If
                        ' The vertical strip is drawn when notchEnd is below L minus Lky, the free
                        ' height above the X edge.
                        If (notchEnd < geo5.L(Linear.m) - geo5.Lky(Linear.m)) Then
                            Dim Bearing As LineBearing = New LineBearing(Viewport)
                            Add(Bearing)
                            ' The vertical strip starts at the height of the X edge and ends
                            ' notchEnd below length L.
                            Bearing.SetValue(geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.Lky(Linear.m) + _InsulationWidth, geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.L(Linear.m) - notchEnd, _BearingAreaHeight, _Bearing.OnePieceSupport)
                            Dim DimensionLine As BearingDimensionLine = New BearingDimensionLine(Viewport)
                            Add(DimensionLine)
                            ' Two lines cover this edge: the bearing part from the X edge up to L
                            ' minus notchEnd, and the end notch up to L.
                            DimensionLine.SetValue(geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.L(Linear.m) - notchEnd, geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.Lky(Linear.m) + _InsulationWidth, NotchEndLabel)
                            DimensionLine = New BearingDimensionLine(Viewport)
                            Add(DimensionLine)
                            DimensionLine.SetValue(geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.L(Linear.m), geo5.B(Linear.m) - geo5.Lkx(Linear.m) - _InsulationWidth, geo5.L(Linear.m) - notchEnd, OnePieceLabel)
                        End If
                End Select
            Else
                ' Multipiece layouts go to one builder per case; each of them already calls
                ' setColorAndBinding itself.
                Select Case _Pos.Geometry.GeometryCase
                    Case "Case2"
                        CreateBearingsMultipieceCase2()
                    Case "Case3"
                        CreateBearingsMultipieceCase3()
                    Case "Case4"
                        CreateBearingsMultipieceCase4()
                    Case "Case5"
                        CreateBearingsMultipieceCase5()
                    Case "Case6"
                        CreateBearingsMultipieceCase6()

                End Select
            End If
            ' Recolors after every layout; the binding list is replaced, so calling it again after
            ' a builder leaves one binding per line.
            setColorAndBinding()
            ' Bounds must follow the drawing, since the children have just been added.
            SetBounds()
        End If
    End Sub

    ''' <summary>
    ''' Computes the bounding box of all children; with no children it is an empty rectangle at the
    ''' origin.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        ' An empty collection would leave no first child to start from, so the box is zeroed
        ' instead.
        If Collection.Count = 0 Then
            mBounds.X = 0
            mBounds.Y = 0
            mBounds.Width = 0
            mBounds.Height = 0
        Else
            Dim vpBase As vp_ViewBase
            ' The first child seeds both the minimum corner and the maxima, so no infinite start
            ' values are needed.
            mBounds.X = Collection(0).Bounds.X
            mBounds.Y = Collection(0).Bounds.Y
            Dim maxx As Double = mBounds.X
            Dim maxy As Double = mBounds.Y
            ' With children at (0, 2, 1, 0.1) and (−0.08, 0, 0.1, 2), given as X, Y, width,
            ' height, the loop gives X −0.08, Y 0, max X 1.0 and max Y 2.1.
            For i As Integer = 0 To Collection.Count - 1
                vpBase = Collection(i)
                mBounds.X = Math.Min(vpBase.Bounds.X, mBounds.X)
                mBounds.Y = Math.Min(vpBase.Bounds.Y, mBounds.Y)

                maxx = Math.Max(vpBase.Bounds.X + vpBase.Bounds.Width, maxx)
                maxy = Math.Max(vpBase.Bounds.Y + vpBase.Bounds.Height, maxy)
            Next
            ' Width and height are measured from the minimum corner: 1.08 and 2.1 in the example
            ' above.
            mBounds.Width = maxx - mBounds.X
            mBounds.Height = maxy - mBounds.Y
        End If
    End Sub

    ''' <summary>
    ''' Sets the gap between slab edge and bearing strip from the position's design code and
    ''' insulating width.
    ''' </summary>
    Private Sub SetInsulationWidth()
        ' Reset first, so that a change away from a listed code or from SP returns the value to
        ' 0.08.
        _InsulationWidth = 0.08
        ' Or and And evaluate every comparison; the wider 0.12 applies only when the design code
        ' matches one of the listed strings exactly and the insulating width is SP.
        If ((_Pos.GeneralStatements.DesignCode = "DIN 1045-1 HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "SIA 262 HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "CZ HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "CZ EC2 HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "EC2 CZ HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "BS HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "PL HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "A HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "NL HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "SWE HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "SWE EC2 HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "ETA HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "US HIT2") Or
            (_Pos.GeneralStatements.DesignCode = "BEL HIT2")) _
            And (_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP) Then _InsulationWidth = 0.12
    End Sub
    ''' <summary>
    ''' Colors every dimension line from the color service and binds it so later color changes
    ''' follow; without that service the old bindings are still removed but nothing is colored.
    ''' </summary>
    Private Sub setColorAndBinding()
        ' Disposing and clearing first keeps repeated calls from adding a second binding per line.
        For Each oldBinding In m_bindings
            oldBinding.Dispose()
        Next
        m_bindings.Clear()
        ' The service is looked up each call, so a service added after construction is still
        ' found.
        Dim service = m_serviceContainer.GetService(Of ColorProxyController)

        ' When no ColorProxyController is registered, the lines keep their own color and stay
        ' unbound.
        If Not service Is Nothing Then
            For i As Integer = 0 To Collection.Count - 1
                Dim gr = Collection(i)
                ' Only children assignable to vp_Dimensional_Line are colored, which includes the
                ' BearingDimensionLine instances; LineBearing strips are left as they are.
                If GetType(SellaVia.ViewGraphic.vp_Dimensional_Line).IsAssignableFrom(gr.GetType) Then
                    Dim g = DirectCast(gr, SellaVia.ViewGraphic.vp_Dimensional_Line)
                    ' The color is set at once, because the binding is not relied on to push the
                    ' current value.
                    g.LineColor = service.DimensionLineColor
                    ' One-way binding from the service color to the line's LineColor; it is kept
                    ' in m_bindings so the next call can dispose it.
                    m_bindings.Add(Hardcodet.Util.Dependencies.LambdaBinding.BindOneWay(Function() service.DimensionLineColor, Function() g.LineColor))
                End If
            Next
        End If
    End Sub
End Class
