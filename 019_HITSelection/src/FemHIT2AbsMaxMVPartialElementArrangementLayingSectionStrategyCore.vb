' Splits one laying section into parts at the points where the Vz_m and M_m combination values of
' a FEM bearing change sign. It then runs a separate element-arrangement strategy on each part and
' joins the results. CreateFemPartsLists reads the node values of every combination group, clips
' them to the FEM interval, and stores the sign-change positions in FemPartsLists as cumulative
' positions from 0 to the interval length. CreateGeoPartsLists turns those positions into part
' lengths fitted to the geometric length, and CreateElementListPartialArrangement walks those
' lengths along the laying section. Each call reads the list stored by the one before, so they
' must run in that order; without any sign change the lists stay empty and the arrangement returns
' Nothing.
Imports System.Drawing
Imports SellaVia.Measurement
Imports HIT.Contract
Imports SellaVia.Math
Imports System.Xml.Serialization
Imports SellaVia.FEM
Imports HIT.Data.Graphic.Contracts
Imports FentaVan.Extensions

Public Class FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategyCore
    ''' <summary>
    ''' Elements collected over all parts, with positions shifted into whole-section coordinates;
    ''' reset on each arrangement call.
    ''' </summary>
    Private m_ElementList As List(Of ISelectableHitElement)
    ''' <summary>
    ''' Cumulative split positions measured from IntervalStartValue; once any split exists it starts
    ''' at 0 and ends at the interval length.
    ''' </summary>
    Private _FemPartsLists As New List(Of Double)
    ''' <summary>
    ''' Consecutive part lengths along the geometric laying section; their running sum gives each
    ''' part's end distance from the section start.
    ''' </summary>
    Private _GeoPartsLists As New List(Of Double)
    Private _IsLeftFreeEdge As Boolean
    Private _IsRightFreeEdge As Boolean
    ''' <summary>
    ''' Parent laying section: its start and end points give the line that parts are cut from, and
    ''' every part is appended to its SubLayingSectionList.
    ''' </summary>
    Private _layingSection As ILayingSection
    Private _IntervalStart As Double = 0
    Private _IntervalLength As Double = 0
    ''' <summary>
    ''' Supplies the geometric and FEM lengths and the start offset used to shift the first and last
    ''' parts between geometry and FEM positions.
    ''' </summary>
    Private _GeoFemSync As GeoFEMSynchronization
    ''' <summary>
    ''' Copied from the laying section; "X" in any case selects the X offset, anything else the Y
    ''' offset.
    ''' </summary>
    Private Direction As String
    ''' <summary>
    ''' Regex patterns handed to each part strategy; parts work on copies, so the positional
    ''' patterns are never added here.
    ''' </summary>
    Private _filters As IList(Of String) = Nothing
    Private m_FEBearing As FemBearing
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' When set, FillTmpFemPartsLists swaps which levels keep the largest and which the smallest
    ''' crossing.
    ''' </summary>
    Private _IsReverseDirection As Boolean = False

    ''' <summary>
    ''' Leaves the laying section, bearing, synchronization and interval at their defaults;
    ''' FillFemPartsLists and the parameter-taking CreateGeoPartsLists overload do not read them.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    Public Sub New(ByVal serviceContainer As IServiceProvider,
                   femBearing As FemBearing,
                   sync As GeoFEMSynchronization,
                   intervalStart As Double, intervalLength As Double,
                   filters As IList(Of String),
                   isLeftFreeEdge As Boolean, isRightFreeEdge As Boolean,
                   layingSection As ILayingSection,
                   isReverseDirection As Boolean)

        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        _IsLeftFreeEdge = isLeftFreeEdge
        _IsRightFreeEdge = isRightFreeEdge
        _layingSection = layingSection
        _IsReverseDirection = isReverseDirection
        IntervalStartValue = intervalStart
        IntervalLengthValue = intervalLength
        ' layingSection is dereferenced here, so it must not be Nothing.
        Direction = layingSection.Direction
        m_FEBearing = femBearing
        _GeoFemSync = sync
        _filters = filters
    End Sub

    Public ReadOnly Property FemPartsLists As List(Of Double)
        Get
            Return _FemPartsLists
        End Get
    End Property

    Public ReadOnly Property GeoPartsLists As List(Of Double)
        Get
            Return _GeoPartsLists
        End Get
    End Property

    ''' <summary>
    ''' Optional HT elements to place; arrangement consumes a copy part by part, so this list itself
    ''' is not shrunk.
    ''' </summary>
    Public Property HTElements As List(Of ISelectableHitElement)

    Private Property IntervalStartValue As Double
        Get
            Return _IntervalStart
        End Get
        Set(value As Double)
            _IntervalStart = value
        End Set
    End Property

    Private Property IntervalLengthValue As Double
        Get
            Return _IntervalLength
        End Get
        Set(value As Double)
            _IntervalLength = value
        End Set
    End Property
#Region "device of arrangement in X direction"
    ''' <summary>
    ''' Needs GeoPartsLists filled first. For each part length it cuts the matching piece of the
    ''' laying section, runs a FemHIT2AbsMaxIntervalMVLayingSectionStrategy on it, and records a
    ''' SubLayingSection on the parent. Returns Nothing instead of an empty list when no part yields
    ''' elements, including when GeoPartsLists is empty.
    ''' </summary>
    Public Function CreateElementListPartialArrangement(ByVal bearingProperties As IBearingProperties) As List(Of ISelectableHitElement)
        m_ElementList = New List(Of ISelectableHitElement)

        Dim FemElementListStartPoint As New PointF(_layingSection.StartPoint.X, _layingSection.StartPoint.Y)
        Dim StartInX As Double = 0
        Dim FemElementListEndPoint As PointF
        Dim GeoXEnd As Double = 0
        Dim FemXStartOffset As Double = 0
        Dim FemXEndOffset As Double = 0
        ' A default filter is set only when none was passed and HT elements exist, so the copies
        ' taken at the HT step below never start from Nothing.
        If _filters Is Nothing And HTElements IsNot Nothing AndAlso HTElements.Count > 0 Then
            _filters = New List(Of String) From {"^(F?E?)*\z"}
        End If
        ' Working copy: HT elements placed in one part are removed from it so later parts do not
        ' place them again.
        Dim tmpHTElements As List(Of ISelectableHitElement) = Nothing
        If HTElements IsNot Nothing Then
            tmpHTElements = New List(Of ISelectableHitElement)(HTElements)
        End If
        For index = 0 To _GeoPartsLists.Count - 1
            ' GeoXEnd is the running sum of part lengths, the distance of this part's end from the
            ' section start.
            GeoXEnd += _GeoPartsLists(index)

            FemElementListEndPoint = Geo.GetPointOnLineWithDistance(_layingSection.StartPoint, _layingSection.EndPoint, GeoXEnd)

            Dim partLayingSection = New LayingSection(m_serviceContainer, _layingSection.Direction, FemElementListStartPoint,
                                                      FemElementListEndPoint)

            Dim FemElementListStrategy As ILayingSectionStrategy = Nothing

            ' Both distances are taken from the section start, so for points on the section line
            ' they equal the previous and the current GeoXEnd.
            Dim layingXStartPoint As Double =
                    Math.Sqrt(
                        (FemElementListStartPoint.X - _layingSection.StartPoint.X) ^ 2 +
                        (FemElementListStartPoint.Y - _layingSection.StartPoint.Y) ^ 2)
            Dim layingXEndPoint As Double =
                    Math.Sqrt(
                        (FemElementListEndPoint.X - _layingSection.StartPoint.X) ^ 2 +
                        (FemElementListEndPoint.Y - _layingSection.StartPoint.Y) ^ 2)
            Dim GeoFemSyncSection = New GeoFEMSynchronization(New StartEndValue(layingXStartPoint, layingXEndPoint))
            Dim filters As IList(Of String) = _filters
            ' FemXStartOffset accumulates FEM positions while FemXEndOffset holds the current
            ' part's FEM length. With IntervalStartValue 100, parts 1000, 2000, 1500, X offset 50
            ' and Fem.length - Geo.length = 120, the parts get 100/1050, then 1150/2000, then
            ' 3150/1570. The FEM lengths sum to 4620, the geometric total plus 120.
            Select Case index
                Case 0
                    ' The first part also takes the start offset between geometry and FEM; with a
                    ' single part only this case runs, since index 0 is tested first.
                    FemXStartOffset = IntervalStartValue
                    If Direction.ToUpper = "X" Then
                        FemXEndOffset = _GeoPartsLists(index) + _GeoFemSync.OffSet.X
                    Else
                        FemXEndOffset = _GeoPartsLists(index) + _GeoFemSync.OffSet.Y
                    End If


                ' The last part takes the remaining FEM length beyond the geometry, less the start
                ' offset already given to the first part.
                Case _GeoPartsLists.Count - 1
                    FemXStartOffset += FemXEndOffset
                    If Direction.ToUpper = "X" Then
                        FemXEndOffset = _GeoPartsLists(index) + (_GeoFemSync.Fem.length - _GeoFemSync.Geo.length -
                                                                _GeoFemSync.OffSet.X)
                    Else
                        FemXEndOffset = _GeoPartsLists(index) + (_GeoFemSync.Fem.length - _GeoFemSync.Geo.length -
                                                                _GeoFemSync.OffSet.Y)
                    End If
                    If tmpHTElements IsNot Nothing AndAlso tmpHTElements.Count > 0 Then
                        filters = New List(Of String)(_filters)
                        filters.Add("^(HT)?(F?E?(HT)?)*(E|F)\z")
                    End If


                Case Else
                    FemXStartOffset += FemXEndOffset
                    FemXEndOffset = _GeoPartsLists(index)

            End Select

            ' Each part gets a fresh copy of _filters plus one pattern chosen by position: the
            ' first part's pattern needs a leading E or F, the last part's a trailing E or F, and
            ' middle parts allow HT anywhere. Once no HT elements remain, _filters is passed
            ' unchanged.
            If tmpHTElements IsNot Nothing AndAlso tmpHTElements.Count > 0 Then
                filters = New List(Of String)(_filters)
                Select Case index
                    Case 0
                        filters.Add("^(E|F)(F?E?(HT)?)*\z")
                    Case _GeoPartsLists.Count - 1
                        filters.Add("^(HT)?(F?E?(HT)?)*(E|F)\z")
                    Case Else
                        filters.Add("^(F?E?(HT)?)*\z")
                End Select
            End If


            ' The strategy receives the same tmpHTElements list object, so removals after each run
            ' are seen by the strategies of later parts.
            FemElementListStrategy = New FemHIT2AbsMaxIntervalMVLayingSectionStrategy(m_serviceContainer,
                                                                                      m_FEBearing, GeoFemSyncSection,
                                                                                      FemXStartOffset, FemXEndOffset,
                                                                                      filters) With {.HTElements = tmpHTElements}
            FemElementListStrategy.BearingProperties = bearingProperties

            ' The strategy is attached to the part's first sub-section before Start runs it and
            ' fills partLayingSection.ElementList.
            partLayingSection.SubLayingSectionList(0).LayingStrategyList.Add(FemElementListStrategy)
            partLayingSection.Start()
            Dim status As New SelectionStatus
            status.SetOK(True)
            ' A part without elements is marked not OK on its own sub-section.
            If partLayingSection.ElementList Is Nothing OrElse partLayingSection.ElementList.Count = 0 Then status.SetOK(False)

            partLayingSection.SubLayingSectionList(0).Status = status
            If partLayingSection.ElementList IsNot Nothing Then
            ' Element positions come back relative to the part start and are shifted by StartInX;
            ' in a part starting at 1000, an element at 200 moves to 1200.
            partLayingSection.ElementList.ForEach(
                Sub(i)
                    i.xStart += StartInX
                    i.xEnd += StartInX
                    m_ElementList.Add(i)
                    If i.Element IsNot Nothing AndAlso i.Element.MainType = "HT" Then
                        ' Placed HT elements leave the working copy, so the HT patterns above stop
                        ' once none are left.
                        tmpHTElements.Remove(i)
                    End If
                End Sub)
            End If

            ' Each part is also recorded on the parent laying section as a SubLayingSection
            ' spanning StartInX to GeoXEnd, carrying the part's forces, overall status and
            ' strategy.
            Dim layingSectionStrategy = New SubLayingSection

            _layingSection.SubLayingSectionList.Add(layingSectionStrategy)
            layingSectionStrategy.xStart = StartInX
            layingSectionStrategy.xEnd = GeoXEnd

            layingSectionStrategy.StaticForces = partLayingSection.SubLayingSectionList(0).StaticForces
            layingSectionStrategy.Status = partLayingSection.Status
            layingSectionStrategy.LayingStrategyList.Add(FemElementListStrategy)
            ' The next part starts where this one ended, both as a distance and as a point.
            StartInX = GeoXEnd
            FemElementListStartPoint = FemElementListEndPoint

        Next
        If m_ElementList IsNot Nothing AndAlso m_ElementList.Count = 0 Then m_ElementList = Nothing
        Return m_ElementList
    End Function

    ''' <summary>
    ''' Clips node values to the open interval between intervalStart and intervalEnd and adds end
    ''' points, giving the samples scanned for sign changes. x must be ascending with one entry per
    ''' value, otherwise an empty list is returned. With x = 0, 1000, 2000, 3000 and interval 500 to
    ''' 2500, nodes 1 and 2 are kept, 500 is interpolated from nodes 0 and 1, and 2500 from nodes 2
    ''' and 3.
    ''' </summary>
    Private Function GetIntervalValuesList(x As Double(), values As FemNoteValues, intervalStart As Double,
                                           intervalEnd As Double) As List(Of IntervalValues)
        If x.Count < 1 OrElse x.Count <> values.Count Then Return New List(Of IntervalValues)
        Dim tmpI As Integer = -1
        ' The Where predicate stores the index in tmpI and Select reads it. This works because
        ' LINQ runs lazily, projecting each kept element before the predicate sees the next one.
        ' Nodes lying exactly on an end are excluded here and handled below.
        Dim xValues = x.Where(Function(n, i)
                                  tmpI = i
                                  Return n > intervalStart And n < intervalEnd
                              End Function).[Select](Function(m) New IntervalValues With {.index = tmpI, .xi = m, .Min = values.Note(tmpI).Min, .Max = values.Note(tmpI).Max}).ToList()
        ' A start point is added only if a node lies before the first kept one; when the interval
        ' begins before x(0), the list starts at the first node.
        If xValues.Count > 0 AndAlso Math.Abs(xValues(0).xi - intervalStart) > 0.0001 AndAlso xValues(0).index > 0 Then
            tmpI = xValues(0).index - 1
            xValues.Insert(0,
                           New IntervalValues() With
              {
                  .index = tmpI,
                  .xi = intervalStart,
                  .Min = MathPlus.Interpolation(x(tmpI), values.Note(tmpI).Min, x(tmpI + 1), values.Note(tmpI + 1).Min, _
                                       intervalStart),
                  .Max = MathPlus.Interpolation(x(tmpI), values.Note(tmpI).Max, x(tmpI + 1), values.Note(tmpI + 1).Max, _
                                       intervalStart)
              })
        ElseIf xValues.Count = 0 AndAlso
                Math.Abs(x(x.Count - 1) - intervalStart) <= 0.0001 Then
            ' With no node inside and the interval starting on the last node, that node's values
            ' stand for the start.
            xValues.Insert(0,
                           New IntervalValues() With
               {
                   .index = x.Count - 1,
                   .xi = intervalStart,
                   .Min = values.Note(x.Count - 1).Min,
                   .Max = values.Note(x.Count - 1).Max
               })
        End If

        ' Same for the end: interpolate between the last kept node and the next, unless the last
        ' kept node is the final node.
        If xValues.Count > 0 AndAlso Math.Abs(xValues(xValues.Count - 1).xi - intervalEnd) > 0.0001 AndAlso _
           xValues(xValues.Count - 1).index < values.Count - 1 Then
            tmpI = xValues(xValues.Count - 1).index + 1
            xValues.Add(New IntervalValues() With
                 {
                     .index = tmpI,
                     .xi = intervalEnd,
                     .Min = MathPlus.Interpolation(x(tmpI - 1), values.Note(tmpI - 1).Min, x(tmpI), values.Note(tmpI).Min,
                                          intervalEnd),
                     .Max = MathPlus.Interpolation(x(tmpI - 1), values.Note(tmpI - 1).Max, x(tmpI), values.Note(tmpI).Max,
                                          intervalEnd)
                 })
        ElseIf xValues.Count = 0 AndAlso
               Math.Abs(x(0) - intervalEnd) <= 0.0001 Then
            ' With no node inside and the interval ending on the first node, that node's values
            ' stand for the end.
            xValues.Insert(0,
                           New IntervalValues() With
               {
                   .index = 0,
                   .xi = intervalEnd,
                   .Min = values.Note(0).Min,
                   .Max = values.Note(0).Max
               })

        End If

        ' No node inside, but the interval lies within the node range: both ends are interpolated
        ' between the nearest node at or below the start and the nearest at or above the end.
        ' tmpMax holds the lower node index and tmpMin the upper; for x = 0, 1000, 2000 and
        ' interval 1000 to 1500 these are nodes 1 and 2.
        If xValues.Count = 0 AndAlso intervalStart >= x(0) AndAlso
           intervalEnd <= x(x.Count - 1) Then
            Dim tmpMax As Integer = x.ToList.IndexOf(x.Where(Function(n) n <= intervalStart).Max)
            Dim tmpMin As Integer = x.ToList.IndexOf(x.Where(Function(n) n >= intervalEnd).Min)
            xValues.Add(New IntervalValues() With
                 {
                     .index = tmpMax,
                     .xi = intervalStart,
                     .Min = MathPlus.Interpolation(x(tmpMax), values.Note(tmpMax).Min, x(tmpMin), values.Note(tmpMin).Min,
                                          intervalStart),
                     .Max = MathPlus.Interpolation(x(tmpMax), values.Note(tmpMax).Max, x(tmpMin), values.Note(tmpMin).Max,
                                          intervalStart)
                 })
            xValues.Add(New IntervalValues() With
                 {
                     .index = tmpMin,
                     .xi = intervalEnd,
                     .Min = MathPlus.Interpolation(x(tmpMax), values.Note(tmpMax).Min, x(tmpMin), values.Note(tmpMin).Min,
                                          intervalEnd),
                     .Max = MathPlus.Interpolation(x(tmpMax), values.Note(tmpMax).Max, x(tmpMin), values.Note(tmpMin).Max,
                                          intervalEnd)
                 })

        End If

        Return xValues
    End Function

    ''' <summary>
    ''' Returns the positions, measured from IntervalStartValue, where the Min value changes sign,
    ''' in scan order; needs at least one sample. A crossing is placed by the ratio of the two
    ''' absolute values: samples at 1200 (Min -30) and 1600 (Min 10) with IntervalStartValue 1000
    ''' give 200 + 400 * 30 / 40 = 500.
    ''' </summary>
    Private Function PartLengthsWithSameSignOfMin(MinValues As List(Of IntervalValues)) As List(Of Double)
        Dim parts As New List(Of Double)
        Dim tmpS As Integer = Math.Sign(MinValues(0).Min)
        Dim tmpS1 As Integer
        For i = 1 To MinValues.Count - 1
            tmpS1 = Math.Sign(MinValues(i).Min)
            ' tmpS only moves on a recorded crossing, so after a first value of exactly 0, or once
            ' a value reaches exactly 0, no further crossings are recorded; a step onto exactly 0
            ' is placed at that sample.
            If tmpS <> tmpS1 AndAlso tmpS <> 0 Then
                Dim tmpPart As Double = MinValues(i - 1).xi - IntervalStartValue
                Dim tmpPartLength As Double = MinValues(i).xi - MinValues(i - 1).xi
                tmpPart += tmpPartLength * Math.Abs(MinValues(i - 1).Min) /
                           (Math.Abs(MinValues(i - 1).Min) + Math.Abs(MinValues(i).Min))
                parts.Add(tmpPart)
                tmpS = tmpS1
            End If
        Next
        Return parts
    End Function

    ''' <summary>
    ''' Same scan as PartLengthsWithSameSignOfMin, applied to the Max values.
    ''' </summary>
    Private Function PartLengthsWithSameSignOfMax(MaxValues As List(Of IntervalValues)) As List(Of Double)
        Dim parts As New List(Of Double)
        Dim tmpS As Integer = Math.Sign(MaxValues(0).Max)
        Dim tmpS1 As Integer
        For i = 1 To MaxValues.Count - 1
            tmpS1 = Math.Sign(MaxValues(i).Max)
            If tmpS <> tmpS1 AndAlso tmpS <> 0 Then
                Dim tmpPart As Double = MaxValues(i - 1).xi - IntervalStartValue
                Dim tmpPartLength As Double = MaxValues(i).xi - MaxValues(i - 1).xi
                tmpPart += tmpPartLength * Math.Abs(MaxValues(i - 1).Max) /
                           (Math.Abs(MaxValues(i - 1).Max) + Math.Abs(MaxValues(i).Max))
                parts.Add(tmpPart)
                tmpS = tmpS1
            End If
        Next
        Return parts
    End Function

    ''' <summary>
    ''' Adds one level list for this combination group to tmpFemPartsLists, even if it stays empty.
    ''' The i-th crossings of the four lists form level i, and the kept value alternates between the
    ''' largest and the smallest. Example: Vz Min 400, 900; Vz Max 450; M Min 380, 1000; M Max none
    ''' give 450, then 900.
    ''' </summary>
    Public Sub FillTmpFemPartsLists(tmpFemPartsLists As List(Of List(Of Double)), Vz_m As List(Of IntervalValues),
                                    M_m As List(Of IntervalValues))
        Dim VzPartsLeft = PartLengthsWithSameSignOfMin(Vz_m)
        Dim VzPartsRight = PartLengthsWithSameSignOfMax(Vz_m)
        Dim MPartsLeft = PartLengthsWithSameSignOfMin(M_m)
        Dim MPartsRight = PartLengthsWithSameSignOfMax(M_m)

        Dim LevelPartsLists As New List(Of Double)
        tmpFemPartsLists.Add(LevelPartsLists)
        Dim tmpCount As Integer = Math.Max(Math.Max(Math.Max(VzPartsLeft.Count, VzPartsRight.Count),
                                                    MPartsLeft.Count),
                                           MPartsRight.Count)
        ''For Q model only
        ''For Lift possibility the Partlengthlist must be empty
        If tmpCount > 0 AndAlso UseXElements() AndAlso M_m.Where(Function(item) item.Max <> 0 Or item.Min <> 0).Any Then
            Return
        End If
        For i = 0 To tmpCount - 1
            If Not _IsReverseDirection And i Mod 2 = 0 Or _IsReverseDirection And i Mod 2 <> 0 Then
                ' Max von geordneten Teillängen im Level aller TeilängenList(z. B. VZ_m, Vz_p, M_m ,M_p)finden
                Dim tmpValue As Double = -1
                ' Starting at -1 and keeping only positive results drops a level whose crossings
                ' all lie exactly on the interval start.
                If i < VzPartsLeft.Count Then tmpValue = Math.Max(tmpValue, VzPartsLeft(i))
                If i < VzPartsRight.Count Then tmpValue = Math.Max(tmpValue, VzPartsRight(i))
                If i < MPartsLeft.Count Then tmpValue = Math.Max(tmpValue, MPartsLeft(i))
                If i < MPartsRight.Count Then tmpValue = Math.Max(tmpValue, MPartsRight(i))
                If tmpValue > 0 Then LevelPartsLists.Add(tmpValue) ' max of Part of a level
            Else
                ' Min von geordneten Teillängen im Level aller Parts-Listen z. B. VZ_m, Vz_p, M_m ,M_p finden
                Dim tmpValue As Double = Double.MaxValue
                If i < VzPartsLeft.Count Then tmpValue = Math.Min(tmpValue, VzPartsLeft(i))
                If i < VzPartsRight.Count Then tmpValue = Math.Min(tmpValue, VzPartsRight(i))
                If i < MPartsLeft.Count Then tmpValue = Math.Min(tmpValue, MPartsLeft(i))
                If i < MPartsRight.Count Then tmpValue = Math.Min(tmpValue, MPartsRight(i))
                If tmpValue < Double.MaxValue Then LevelPartsLists.Add(tmpValue) ' Min of Part of a level
            End If
        Next

    End Sub

    ''' <summary>
    ''' Merges the level lists of all groups into femPartsLists, then frames them with 0 and
    ''' intervalLength. Levels 450, 900 and 500 with length 2000 give 500 and 900, and finally 0,
    ''' 500, 900, 2000.
    ''' </summary>
    Public Sub FillFemPartsLists(tmpFemPartsLists As List(Of List(Of Double)), femPartsLists As List(Of Double),
                                 intervalLength As Double)
        If femPartsLists.Count > 0 Then femPartsLists.Clear()
        ' An empty tmpFemPartsLists gives no levels. Levels of all combination groups merge
        ' by position: even positions take the largest, odd the smallest, with no reversal.
        For i = 0 To tmpFemPartsLists.Select(Function(n) n.Count).DefaultIfEmpty(0).Max - 1
            If i Mod 2 = 0 Then
                Dim tmpValue As Double = -1
                For t = 0 To tmpFemPartsLists.Count - 1
                    If i < tmpFemPartsLists(t).Count Then tmpValue = Math.Max(tmpValue, tmpFemPartsLists(t)(i))
                Next
                If tmpValue > 0 Then femPartsLists.Add(tmpValue)
            Else
                Dim tmpValue As Double = Double.MaxValue
                For t = 0 To tmpFemPartsLists.Count - 1
                    If i < tmpFemPartsLists(t).Count Then tmpValue = Math.Min(tmpValue, tmpFemPartsLists(t)(i))
                Next
                If tmpValue < Double.MaxValue Then femPartsLists.Add(tmpValue)
            End If
        Next
        ' An empty result gets no 0 or end entry, which later leaves GeoPartsLists empty.
        If femPartsLists.Count > 0 Then
            ' Fügen Sie die letzte Strecke auf der Position IntervalLength im FemPartsList ein, falls sie nicht eingebaut ist
            If Math.Abs(femPartsLists(femPartsLists.Count - 1) - intervalLength) > 0.001 Then _
                femPartsLists.Add(intervalLength)
            ' Füge die erste Strecke : Null ein
            femPartsLists.Insert(0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Builds node positions along the bearing, samples Vz_m and M_m of every combination group
    ''' over the interval, and fills FemPartsLists. The interval start and length must be on the
    ''' same scale as these positions.
    ''' </summary>
    Public Sub CreateFemPartsLists()
        Dim objFe As FiniteElemente = FiniteElemente.GetInstance

        Dim tmpFemPartsLists As New List(Of List(Of Double))
        ' Positions are the plan distances of each node from the first, scaled by 1000; KnotenNr
        ' counts from 1 while x counts from 0. They only rise if the nodes are ordered along the
        ' bearing.
        Dim x(m_FEBearing.Count - 1) As Double
        x(0) = 0
        For i = 2 To m_FEBearing.Count
            x(i - 1) = 1000 * Math.Sqrt((objFe.Knoten(m_FEBearing.KnotenNr(i)).X -
                                         objFe.Knoten(m_FEBearing.KnotenNr(1)).X) ^ 2 +
                                        (objFe.Knoten(m_FEBearing.KnotenNr(i)).Y -
                                         objFe.Knoten(m_FEBearing.KnotenNr(1)).Y) ^ 2)
        Next
        ' Bearbeitung Combinationen nennen muss, damit die Teilung richtig gemacht wird.
        For g = Math.Max(1, FemBearingList.GetInstance.CombinationGroups.Count) - 1 To 0 Step -1


            ' Groups are visited from the last down to 0, and Math.Max makes group 0 run even when
            ' the group list is empty.
            Dim Vz_m = GetIntervalValuesList(x, m_FEBearing.CombinationValueList("Vz_m").ExFromGroup(g), _
                                             IntervalStartValue, IntervalStartValue + IntervalLengthValue)
            Dim M_m = GetIntervalValuesList(x, m_FEBearing.CombinationValueList("M_m").ExFromGroup(g), _
                                            IntervalStartValue, IntervalStartValue + IntervalLengthValue)

            ' A group without Vz_m samples adds no level list.
            If Vz_m.Count = 0 Then Continue For

            FillTmpFemPartsLists(tmpFemPartsLists, Vz_m, M_m)
        Next
        ' With no levels this leaves FemPartsLists empty.
        FillFemPartsLists(tmpFemPartsLists, _FemPartsLists, IntervalLengthValue)
    End Sub


    ''' <summary>
    ''' Reads the stored FemPartsLists, so CreateFemPartsLists must have run; the geometric length
    ''' comes from the synchronization.
    ''' </summary>
    Public Sub CreateGeoPartsLists()
        CreateGeoPartsLists(_FemPartsLists, _GeoPartsLists, _IsLeftFreeEdge, _IsRightFreeEdge, _GeoFemSync.Geo.length)
    End Sub

    ''' <summary>
    ''' Turns cumulative FEM positions into part lengths, rounds the edge parts, corrects the total
    ''' to geoLength and folds very short parts into their neighbour. Empty input leaves
    ''' geoPartsLists empty.
    ''' </summary>
    Public Sub CreateGeoPartsLists(femPartsLists As List(Of Double), geoPartsLists As List(Of Double), _
                                   isLeftFreeEdge As Boolean, isRightFreeEdge As Boolean, geoLength As Double)
        If geoPartsLists.Count > 0 Then geoPartsLists.Clear()
        ' Below 550 the split is dropped, and the last position, the interval length, becomes the
        ' only part without being matched to geoLength.
        If femPartsLists.Count > 0 AndAlso
           femPartsLists(femPartsLists.Count - 1) < 550 Then 'If IntervalLength < 1m when imposible to devide  in more Parts  then take all  Length 
            geoPartsLists.Add(femPartsLists(femPartsLists.Count - 1))
            Return
        End If

        ' Neighbour differences: positions 0, 500, 900, 2000 give lengths 500, 400, 1100.
        For i = 1 To femPartsLists.Count - 1
            geoPartsLists.Add(femPartsLists(i) - femPartsLists(i - 1))
        Next
        Dim tmp As Double
        Dim id As Integer

        ' And binds tighter than Or, so this runs with more than two parts, or with two parts and
        ' a free left edge. The first part is rounded by RoundUpCommonFactor with 500 and the
        ' change is taken from the second part; a remainder of 0.1 or less removes it. If 500,
        ' 400, 1100 rounded to 1000, the second would become -100 and vanish, leaving 1000, 1100.
        If (isLeftFreeEdge And geoPartsLists.Count > 1 Or geoPartsLists.Count > 2) Then
            tmp = MathPlus.RoundUpCommonFactor(Of Double)(geoPartsLists(0), 500)
            Dim newTmp As Double = geoPartsLists(1) - (tmp - geoPartsLists(0)) 's. nicht genau
            geoPartsLists.RemoveAt(0)
            geoPartsLists.RemoveAt(0)
            If newTmp > 0.1 Then geoPartsLists.Insert(0, newTmp)
            geoPartsLists.Insert(0, tmp)
        End If

        ' Mirror of the left step on the last two parts, using the right free edge for the
        ' two-part case.
        If (isRightFreeEdge And geoPartsLists.Count > 1 Or geoPartsLists.Count > 2) Then
            id = geoPartsLists.Count - 1
            tmp = MathPlus.RoundUpCommonFactor(Of Double)(geoPartsLists(id), 500)
            Dim newTmp As Double = geoPartsLists(id - 1) - (tmp - geoPartsLists(id)) 's. nicht genau
            geoPartsLists.RemoveAt(id)
            geoPartsLists.RemoveAt(id - 1)
            If newTmp > 0.1 Then geoPartsLists.Add(newTmp)
            geoPartsLists.Add(tmp)
        End If

        ' The delta comes off one part: the second with more than two parts; with two, the first
        ' whose remainder by 500 exceeds 1, else the first, or the second with a free left edge.
        ' For 1000, 1100 and geoLength 2000, 100 comes off 1100, giving 1000, 1000.
        Dim tmpDelta As Double = geoPartsLists.Sum - geoLength

        If geoPartsLists.Count > 0 AndAlso Math.Abs(tmpDelta) > 0.001 Then 'Differenz muss mindestens 1mm be
            Dim tmpi As Integer = 0
            If geoPartsLists.Count > 2 Then
                tmpi = 1
            End If
            If geoPartsLists.Count = 2 Then 'derTeilungspunkt sol auf einer vollen mrtraue aufsetzen
                tmpi = geoPartsLists.IndexOf(geoPartsLists.Where(Function(n) n Mod 500 > 1).FirstOrDefault())
                If tmpi < 0 Then
                    tmpi = 0
                    If isLeftFreeEdge Then
                        tmpi = 1
                    End If
                End If
            End If
            ' Insert followed by RemoveAt replaces the part at tmpi in place.
            geoPartsLists.Insert(tmpi, geoPartsLists(tmpi) - tmpDelta)
            geoPartsLists.RemoveAt(tmpi + 1)
        End If
        Dim i1 As Integer = 0
        If geoPartsLists.Count > 1 Then

            ' A part shorter than 250 is added to the part before it and removed, keeping the
            ' total; part 0 only absorbs, and checks stop once i1 reaches Count-2. For example,
            ' 1000, 200, 800, 1500 becomes 1200, 800, 1500.
            Do
                If geoPartsLists(i1 + 1) < 250 Then
                    geoPartsLists(i1) += geoPartsLists(i1 + 1)
                    geoPartsLists.RemoveAt(i1 + 1)
                Else
                    i1 += 1
                End If
            Loop While i1 < geoPartsLists.Count - 2
        End If

    End Sub

    ''' <summary>
    ''' X elements count as enabled unless an IPlusService is registered and enabled, in which case
    ''' its XElementsEnabled flag decides.
    ''' </summary>
    Private Function UseXElements() As Boolean
        Dim plusService = m_serviceContainer.GetService(Of IPlusService)()
        If Not ReferenceEquals(plusService, Nothing) AndAlso plusService.Enabled Then
            Return plusService.XElementsEnabled
        Else
            Return True
        End If
    End Function
#End Region

End Class
