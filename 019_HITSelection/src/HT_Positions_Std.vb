' Picks and positions the supported elements for one laying section of a bearing, using
' finite-element support reactions and a cutting optimisation. FillCombiGroupMVList collects
' moment and shear extremes per combination group, and GetSupportReactionMinMax softens isolated
' peaks through FemMaximumSmoothedPerSupport. CreateElementListHIT2 then passes the HT elements
' whose midpoints fall inside the section to the cutting strategy. It maps each cut piece to a
' database element, an infill or an air gap, and lays the pieces end to end along the section.
' HTLayingSectionStrategy_Base is a separate abstract strategy that chooses one-piece or
' multi-piece generation from the bearing's piece type.
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Draw2D
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Contract.Utils.ELayer
Imports SellaVia.FEM
Imports FentaVan.Extensions
Imports HIT.Data.Graphic.Contracts
Imports HIT.Contract.Sc
Imports SellaVia.Math
Imports System.Windows.Media

''' <summary>
''' Laying-section strategy that adds cutting optimisation, HT element placement and single-peak
''' smoothing of support reactions to the inherited behaviour.
''' </summary>
<Serializable>
Public Class FemHIT2AbsMaxMVLayingSectionStrategy
    Inherits FemHIT1AbsMaxMVLayingSectionStrategy

    ''' <summary>
    ''' Created in the constructor and fed with the in-section HT elements and the section geometry
    ''' just before each cutting run.
    ''' </summary>
    Dim _cuttingStrategy As HIT2CuttingOptimizationStrategy
    ''' <summary>
    ''' Shear and moment extremes left by FillCombiGroupMVList; after its descending loop they hold
    ''' the values of combination group 0.
    ''' </summary>
    Dim _VCombi0 As MinMax
    Dim _MCombi0 As MinMax
    ''' <summary>
    ''' Passed unchanged to the cutting strategy; stays Nothing when the three-argument constructor
    ''' is used.
    ''' </summary>
    Protected _filters As IList(Of String) = Nothing
    ''' <summary>
    ''' Must be set by the caller before GetElementList; a Nothing or empty list yields no HT
    ''' pieces.
    ''' </summary>
    Dim _HTElements As List(Of ISelectableHitElement)
    Dim _HTElementsWithinCurrentLayingSection As List(Of ISelectableHitElement)

    Sub New(serviceContainer As IServiceProvider, femBearing As FemBearing, sync As GeoFEMSynchronization)
        MyBase.New(serviceContainer, femBearing, sync)

        _cuttingStrategy = New HIT2CuttingOptimizationStrategy(serviceContainer)

    End Sub

    Sub New(serviceContainer As IServiceProvider, femBearing As FemBearing, sync As GeoFEMSynchronization, filters As IList(Of String))
        Me.New(serviceContainer, femBearing, sync)
        _filters = filters
    End Sub

    Public Property HTElements As List(Of ISelectableHitElement)
        Get
            Return _HTElements
        End Get
        Set(value As List(Of ISelectableHitElement))
            _HTElements = value
        End Set
    End Property

    Public Property HTElementsWithinCurrentLayingSection As List(Of ISelectableHitElement)
        Get
            Return _HTElementsWithinCurrentLayingSection
        End Get
        Set(value As List(Of ISelectableHitElement))
            _HTElementsWithinCurrentLayingSection = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the list on every call, so the result reflects the current HTElements, geometry and
    ''' model.
    ''' </summary>
    Public Overrides Function GetElementList() As System.Collections.Generic.List(Of Contract.ISelectableHitElement)
        CreateElementList()
        Return m_ElementList
    End Function

    Protected Overrides Sub CreateElementList()
        ' Resetting first means any early return in CreateElementListHIT2 leaves the list as
        ' Nothing rather than a stale result.
        m_ElementList = Nothing
        CreateElementListHIT2()
    End Sub

    Private Sub CreateElementListHIT2()
        Dim ctrl As IViewController = m_serviceContainer.GetService(Of IViewController)()
        m_Pos = CType(CType(ctrl, IController).Model, Project.HitPosition)
        Dim HIT As Double = CType(CType(CType(ctrl, IController).Model, Project.HitPosition).Geometry.GetComponent(Of Project.hHitGeometry)(), Project.hHitGeometry).
            hHIT(Linear.mm)
        Dim BKL As String = String.Empty
        Dim Bsf As Integer = CType(CType(CType(ctrl, IController).Model, Project.HitPosition).GeneralStatements.FireProtection, Integer)
        Dim case2 As Project.Case2SlabGeometrie = CType(CType(CType(ctrl, IController).Model, Project.HitPosition).Geometry.GetComponent(Of Project.Case2SlabGeometrie)(), Project.Case2SlabGeometrie)
        Dim Nose As Project.NoseGeometry = CType(CType(CType(ctrl, IController).Model, Project.HitPosition).Geometry.GetComponent(Of Project.NoseGeometry)(), Project.NoseGeometry)
        If Nose IsNot Nothing Then
            Dim nh As Integer = Nose.nh(Linear.cm)
        End If
        ' Must run before the element lookups below, because it fills _MCombi0 and _VCombi0, which
        ' they use.
        FillCombiGroupMVList()
        HTElementsWithinCurrentLayingSection = GetHTElementsWithinCurrentLayingSection()
        _cuttingStrategy.HTElements = HTElementsWithinCurrentLayingSection
        _cuttingStrategy.Geo = _GeoFemSync.Geo
        'Läge bis zu xx-Waste einer Verlegestrecke mit Infills füllen: Unterschied 200 - 1200
        Dim CuttingResult As System.Collections.Generic.IList(Of ICuttingElement) =
                    _cuttingStrategy.GetElementList(_GeoFemSync.Geo.length,
                                         m_Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization,
                                         m_Pos.GeneralStatements.UsableElements.Elements100cm,
                                         m_Pos.GeneralStatements.UsableElements.Elements50cm,
                                         m_Pos.GeneralStatements.UsableElements.Elements25cm,
                                         m_Pos.GeneralStatements.UsableElements.ElementsInfills, Me.Direction, _filters)

        If CuttingResult IsNot Nothing Then

            ' Each variable ends up with the largest LoadFactor among plain pieces of nominal
            ' length 1000, 500 or 250 (within 0.001), or 0 if there is none.
            Dim MinLength1000 As Double = 0.0
            Dim MinLength500 As Double = 0.0
            Dim MinLength250 As Double = 0.0

            For i As Integer = 0 To CuttingResult.Count - 1
                If CuttingResult(i) Is Nothing OrElse TypeOf CuttingResult(i) Is CutOptInfills Then Continue For
                If Math.Abs(CuttingResult(i).Length - 1000) < 0.001 Then MinLength1000 = Math.Max(MinLength1000, CuttingResult(i).LoadFactor) Else If Math.Abs(CuttingResult(i).Length - 500) < 0.001 Then MinLength500 = Math.Max(MinLength500, CuttingResult(i).LoadFactor) Else If Math.Abs(CuttingResult(i).Length - 250) < 0.001 Then MinLength250 = Math.Max(MinLength250, CuttingResult(i).LoadFactor)
            Next
            ' Marks the moment as null only when both the max and min moment of group 0 are below
            ' 1e-4 in magnitude.
            Me.IsMomentNull = (Math.Abs(_MCombi0.Max) < 0.0001) And (Math.Abs(_MCombi0.Min) < 0.0001)

            ' The three argument sets differ only in nominal length and load factor; StaticForces
            ' is taken from the 1000 set.
            Dim arg As New HIT2DataArguments(HIT, 1000, m_Pos.GeneralStatements.InsulatingWidth, _MCombi0.Max, 0, _MCombi0.Min, 0, _VCombi0.Max, 0, _VCombi0.Min, 0, MinLength1000, Me.BearingProperties, m_Pos.GeneralStatements.MaximumUtilization, Me.Direction, False)
            Dim arg2 As New HIT2DataArguments(HIT, 500, m_Pos.GeneralStatements.InsulatingWidth, _MCombi0.Max, 0, _MCombi0.Min, 0, _VCombi0.Max, 0, _VCombi0.Min, 0, MinLength500, Me.BearingProperties, m_Pos.GeneralStatements.MaximumUtilization, Me.Direction, False)
            Dim arg3 As New HIT2DataArguments(HIT, 250, m_Pos.GeneralStatements.InsulatingWidth, _MCombi0.Max, 0, _MCombi0.Min, 0, _VCombi0.Max, 0, _VCombi0.Min, 0, MinLength250, Me.BearingProperties, m_Pos.GeneralStatements.MaximumUtilization, Me.Direction, False)
            Me.StaticForces = arg.StaticForces
            Dim hdb = m_serviceContainer.GetService(Of IHitDataBase)()
            Dim p10 As ISelectableHitElement = hdb.GetSelectableElement(arg)
            Dim p5 As ISelectableHitElement = hdb.GetSelectableElement(arg2)
            Dim p25 As ISelectableHitElement = hdb.GetSelectableElement(arg3)

            Dim X As Double = 0
            ' Returns only when all three lookups failed; a single missing size is tolerated until
            ' a piece of that size actually appears below.
            If (p10 Is Nothing And (p5 Is Nothing And p25 Is Nothing)) Then Return
            m_ElementList = New List(Of ISelectableHitElement)
            ' Working copy so that consuming HT elements in order does not shrink the
            ' HTElementsWithinCurrentLayingSection property list.
            Dim highT = New List(Of ISelectableHitElement)(HTElementsWithinCurrentLayingSection)

            ' Index of the last element added; the positioning step below increments it once per
            ' added element.
            Dim k = -1
            For i As Integer = 0 To CuttingResult.Count - 1
                ' Exact type comparison, so derived cut types fall through to the infill, air-gap
                ' and HT branches.
                If CuttingResult(i).[GetType]() Is GetType(CutOptElement) Then
                    If Math.Abs(CuttingResult(i).Length - 1000) < 0.001 Then

                        ' A required size with no matching database element invalidates the whole
                        ' section, so the partial list is discarded.
                        If p10 Is Nothing Then
                            m_ElementList = Nothing
                            Exit Sub
                        End If

                        ' Each piece gets its own copy so that the xStart and xEnd written below
                        ' are not shared between pieces of the same size.
                        m_ElementList.Add(CType(p10, System.ICloneable).Clone())

                    ElseIf Math.Abs(CuttingResult(i).Length - 500) < 0.001 Then

                        If p5 Is Nothing Then
                            m_ElementList = Nothing
                            Exit Sub
                        End If

                        m_ElementList.Add(CType(p5, System.ICloneable).Clone())

                    ElseIf Math.Abs(CuttingResult(i).Length - 250) < 0.001 Then

                        If p25 Is Nothing Then
                            m_ElementList = Nothing
                            Exit Sub
                        End If

                        m_ElementList.Add(CType(p25, System.ICloneable).Clone())

                    End If
                ElseIf TypeOf CuttingResult(i) Is CutOptInfills Then

                    ' Infills are looked up individually by insulating width, HIT height and their
                    ' own cut length, so none needs cloning.
                    Dim args As New HIT2FKDataArguments(m_Pos.GeneralStatements.InsulatingWidth, HIT, CuttingResult(i).Length)
                    Dim infill As ISelectableHitElement = hdb.GetSelectableElement(args)
                    If infill Is Nothing Then
                        m_ElementList = Nothing
                        Exit Sub
                    End If
                    m_ElementList.Add(infill)
                Else 'Airgab
                    ' Air gaps only advance the running position; Continue skips the positioning
                    ' step, so the next piece starts after the gap.
                    If TypeOf CuttingResult(i) Is CutOptAirGab Then
                        X += CuttingResult(i).Length
                        Continue For

                    Else
                        ' HT pieces use the in-section HT elements in list order, one per HT cut
                        ' piece.
                        If TypeOf CuttingResult(i) Is CutOptHT Then
                            m_ElementList.Add(highT.First())
                            highT.Remove(highT.First())
                        End If
                    End If
                End If
                ' Pieces are laid end to end from 0; e.g. a 1000 element, a 200 gap and a 500
                ' element give 0–1000 and 1200–1700.
                k += 1
                m_ElementList(k).xStart = X
                X += m_ElementList(k).Element.Length
                m_ElementList(k).xEnd = X
            Next

            ' In CustomFit mode the last element is trimmed when the run overshoots the section by
            ' more than 1; e.g. three 1000 pieces on a length of 2740 end at 2740 rather than
            ' 3000.
            If m_Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit Then
                If (X - _GeoFemSync.Geo.length) > 1 Then
                    m_ElementList(k).xEnd = _GeoFemSync.Geo.length
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Builds one MaV entry per combination group; at least one entry is built even when there are
    ''' no groups.
    ''' </summary>
    Public Overrides Sub FillCombiGroupMVList()
        CombiGroupMVList.Clear()
        ' Runs from the last group down to 0, e.g. 3 groups give 2, 1, 0; with no groups only
        ' index 0 is evaluated.
        For ic = Math.Max(1, FemBearingList.GetInstance.CombinationGroups.Count) - 1 To 0 Step -1
            GetSupportReactionMinMax(_MCombi0, _VCombi0, ic)
            ' Values below 1e-6 in magnitude are snapped to exactly 0 so that numerical noise
            ' counts as no force.
            If _MCombi0.Max <> 0.0 AndAlso Math.Abs(_MCombi0.Max) < 0.000001 Then _MCombi0.Max = 0.0
            If _MCombi0.Min <> 0.0 AndAlso Math.Abs(_MCombi0.Min) < 0.000001 Then _MCombi0.Min = 0.0
            If _VCombi0.Max <> 0.0 AndAlso Math.Abs(_VCombi0.Max) < 0.000001 Then _VCombi0.Max = 0.0
            If _VCombi0.Min <> 0.0 AndAlso Math.Abs(_VCombi0.Min) < 0.000001 Then _VCombi0.Min = 0.0
            ' A sign change shows when |max+min| differs from |max|+|min|; e.g. max 5, min -3
            ' gives 2 against 8, while max 5, min 3 gives 8 against 8.
            VSignChanged = Math.Abs(Math.Abs(_VCombi0.Max + _VCombi0.Min) - (Math.Abs(_VCombi0.Max) + Math.Abs(_VCombi0.Min))) > 0.001
            MSignChanged = Math.Abs(Math.Abs(_MCombi0.Max + _MCombi0.Min) - (Math.Abs(_MCombi0.Max) + Math.Abs(_MCombi0.Min))) > 0.001
            Dim V As Double = _VCombi0.Max
            Dim M As Double = _MCombi0.Max
            ' M and V keep whichever extreme has the larger magnitude, e.g. max 4 and min -6 give
            ' -6.
            If Math.Abs(_VCombi0.Min) > Math.Abs(V) Then V = _VCombi0.Min
            If Math.Abs(_MCombi0.Min) > Math.Abs(M) Then M = _MCombi0.Min
            ' Overwritten on each pass, so the value left afterwards belongs to group 0.
            hitType = GetHitType(_MCombi0, _VCombi0)
            ' Inserting at the front while counting down leaves the list in ascending group order.
            CombiGroupMVList.Insert(0, New MaV(M, V, _MCombi0, _VCombi0))
        Next
    End Sub

    ''' <summary>
    ''' Writes the shear extremes into v and the moment extremes into m for one combination group,
    ''' then replaces isolated peaks with smoothed values.
    ''' </summary>
    Protected Overrides Sub GetSupportReactionMinMax(ByRef m As MinMax, ByRef v As MinMax, combiGroupIndex As Integer)
        m_SupportReaction = New FemMaximumPerSupport()

        ' The fresh per-support evaluator is also set on the bearing, replacing whatever strategy
        ' it held before.
        m_FEBearing.SupportReactionEvaluationStategy = m_SupportReaction

        Dim V_strip As FemNoteValues = m_FEBearing.CombinationValueList("Vz_m").ExFromGroup(combiGroupIndex)
        m_SupportReaction.Evaluated(V_strip)
        v = m_SupportReaction.Result
        Dim M_girder As FemNoteValues = m_FEBearing.CombinationValueList("M_m").ExFromGroup(combiGroupIndex)
        m_SupportReaction.Evaluated(M_girder)
        m = m_SupportReaction.Result
        ' Runs after the plain extremes, because the smoothing is seeded from those values and
        ' only overwrites an extreme where a single peak is found.
        ConsiderFemSupportSinglePeak("Vz", v, combiGroupIndex)
        ConsiderFemSupportSinglePeak("M", m, combiGroupIndex)
    End Sub

    Protected Overridable Sub ConsiderFemSupportSinglePeak(force As String, ByRef minMax As SellaVia.FEM.MinMax, combiGroupIndex As Integer)
        ' Peaks are found in the "_m" list, which is also passed to the smoother, while each peak
        ' is evaluated on the unsuffixed force list.
        Dim M_girder As FemNoteValues = m_FEBearing.CombinationValueList(String.Format("{0}_m", force)).ExFromGroup(combiGroupIndex)
        Dim singlePeaks = FemSupportHasSinglePeak_Max(M_girder)
        ' Running extremes over all peaks; because minMax is updated inside the loop, each later
        ' smoother is seeded with the result of the earlier peaks.
        Dim max As Double = System.Double.MinValue
        For Each peak In singlePeaks
            m_SupportReaction = New FemMaximumSmoothedPerSupport(m_FEBearing, minMax, peak, M_girder, singlePeaks)
            Dim M As FemNoteValues = m_FEBearing.CombinationValueList(force).ExFromGroup(combiGroupIndex)
            m_SupportReaction.Evaluated(M)
            max = Math.Max(max, m_SupportReaction.Result.Max)
            minMax.Max = max
        Next
        ' If neither peak search finds anything, minMax keeps the values it came in with.
        singlePeaks = FemSupportHasSinglePeak_Min(M_girder)
        Dim min As Double = System.Double.MaxValue
        For Each peak In singlePeaks
            m_SupportReaction = New FemMaximumSmoothedPerSupport(m_FEBearing, minMax, peak, M_girder, singlePeaks)
            Dim M As FemNoteValues = m_FEBearing.CombinationValueList(force).ExFromGroup(combiGroupIndex)
            m_SupportReaction.Evaluated(M)
            min = Math.Min(min, m_SupportReaction.Result.Min)
            minMax.Min = min
        Next
    End Sub

    ''' <summary>
    ''' True when the neighbour is lower by more than 5% of |value|; e.g. 100 against 94 is true,
    ''' against 96 false.
    ''' </summary>
    Protected Function CheckMaxAgainstNext(value As Double, valueNext As Double) As Boolean
        Return valueNext < value AndAlso Math.Abs(value - valueNext) > (0.05 * Math.Abs(value))
    End Function

    ''' <summary>
    ''' Mirror of CheckMaxAgainstNext for minima: the neighbour must be higher by more than 5% of
    ''' |value|.
    ''' </summary>
    Protected Function CheckMinAgainstNext(value As Double, valueNext As Double) As Boolean
        Return valueNext > value AndAlso Math.Abs(value - valueNext) > (0.05 * Math.Abs(value))
    End Function

    Protected Overridable Function FemSupportHasSinglePeak_Max(values As FemNoteValues) As List(Of SinglePeakResults)
        Dim result = New List(Of SinglePeakResults)()
        ' With fewer than two nodes there is no neighbour to compare against, so no peak is
        ' reported.
        If values.Count < 2 Then Return result
        Dim dist As Double = -1.0
        Dim fe = FiniteElemente.GetInstance()
        For i As Integer = 0 To values.Count - 1
            ' And binds tighter than Or: an inner node must stand out against both neighbours, the
            ' first node against the second, and the last node against the one before it.
            If (i > 0 AndAlso CheckMaxAgainstNext(values.Note(i).Max, values.Note(i - 1).Max)) And (i < values.Count - 1 AndAlso CheckMaxAgainstNext(values.Note(i).Max, values.Note(i + 1).Max)) Or (i = 0 AndAlso CheckMaxAgainstNext(values.Note(i).Max, values.Note(i + 1).Max)) Or (i = values.Count - 1 AndAlso CheckMaxAgainstNext(values.Note(i).Max, values.Note(i - 1).Max)) Then
                ' Node numbers are 1-based, hence i + 1; the peak position is the straight X-Y
                ' distance from the bearing's first node.
                Dim nextKnoten = fe.Knoten(m_FEBearing.KnotenNr(i + 1))
                Dim firstKnoten = fe.Knoten(m_FEBearing.KnotenNr(1))
                dist = Math.Sqrt(Math.Pow(nextKnoten.X - firstKnoten.X, 2) + Math.Pow(nextKnoten.Y - firstKnoten.Y, 2))
                Dim r = New SinglePeakResults()
                r.HasPeak = True
                r.DistanceToPeak = dist
                r.PeakValue = values.Note(i).Max
                r.ExtremeValueType = EExtremeValueType.Max
                result.Add(r)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Same search as FemSupportHasSinglePeak_Max, but over the Min values and with
    ''' CheckMinAgainstNext.
    ''' </summary>
    Protected Overridable Function FemSupportHasSinglePeak_Min(values As FemNoteValues) As List(Of SinglePeakResults)
        Dim result = New List(Of SinglePeakResults)()
        If values.Count < 2 Then Return result
        Dim dist As Double = -1.0
        Dim fe = FiniteElemente.GetInstance()
        For i As Integer = 0 To values.Count - 1
            If (i > 0 AndAlso CheckMinAgainstNext(values.Note(i).Min, values.Note(i - 1).Min)) And (i < values.Count - 1 AndAlso CheckMinAgainstNext(values.Note(i).Min, values.Note(i + 1).Min)) Or (i = 0 AndAlso CheckMinAgainstNext(values.Note(i).Min, values.Note(i + 1).Min)) Or (i = values.Count - 1 AndAlso CheckMinAgainstNext(values.Note(i).Min, values.Note(i - 1).Min)) Then
                Dim nextKnoten = fe.Knoten(m_FEBearing.KnotenNr(i + 1))
                Dim firstKnoten = fe.Knoten(m_FEBearing.KnotenNr(1))
                dist = Math.Sqrt(Math.Pow(nextKnoten.X - firstKnoten.X, 2) + Math.Pow(nextKnoten.Y - firstKnoten.Y, 2))
                Dim r = New SinglePeakResults()
                r.HasPeak = True
                r.DistanceToPeak = dist
                r.PeakValue = values.Note(i).Min
                r.ExtremeValueType = EExtremeValueType.Min
                result.Add(r)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Keeps an HT element when its midpoint lies within the section's xStart..xEnd widened by 0.1
    ''' on each side; e.g. 1200–1400 has midpoint 1300.
    ''' </summary>
    Private Function GetHTElementsWithinCurrentLayingSection() As List(Of ISelectableHitElement)
        Dim result As New List(Of ISelectableHitElement)()
        If (HTElements Is Nothing OrElse HTElements.Count = 0) Then Return result
        For i = 0 To HTElements.Count - 1
            Dim middle As Double = ((HTElements(i).xEnd + HTElements(i).xStart) / 2)
            If (middle >= _GeoFemSync.Geo.xStart - 0.1) And (middle <= (_GeoFemSync.Geo.xEnd + 0.1)) Then
                result.Add(HTElements(i))
            End If
        Next
        Return result
    End Function

End Class

''' <summary>
''' Support-reaction evaluator that replaces one peak value by an average over a 0.5-long window
''' around it, clamped to 75–100% of the peak, and still takes the plain extremes in the gaps
''' between all peak windows.
''' </summary>
Class FemMaximumSmoothedPerSupport
    Inherits FemSupportReactionEvaluationStategy

    Dim m_peakResults As SinglePeakResults
    ''' <summary>
    ''' Half-width of a peak window; the full window length is m_intervalLength.
    ''' </summary>
    Const m_IntervalWithPerSide As Double = 0.25
    Const m_intervalLength As Double = 0.5
    Dim m_FEBearing As FemBearing
    Dim m_values_per_metre As FemNoteValues
    Dim m_IntervalStart As Double
    Dim m_IntervalEnd As Double
    ''' <summary>
    ''' Stretches of the bearing not covered by any peak window, in which the plain maximum still
    ''' applies.
    ''' </summary>
    Dim m_Graps As List(Of Interval)

    Public Sub New(bearing As FemBearing, minMax As MinMax, peakResults As SinglePeakResults,
                   values_per_metre As FemNoteValues, peaksResults As List(Of SinglePeakResults))
        m_FEBearing = bearing
        ' Seeding with the incoming extremes keeps the side that this peak's type does not
        ' overwrite in Evaluated.
        mResult.Min = minMax.Min
        mResult.Max = minMax.Max
        m_peakResults = peakResults
        m_values_per_metre = values_per_metre
        m_IntervalStart = 0
        ' Without a bearing, the range end stays 0.
        If m_FEBearing IsNot Nothing Then m_IntervalEnd = m_FEBearing.l
        m_Graps = GrapsBetweenIntervals(peaksResults)
    End Sub

    Public Sub New(bearing As FemBearing, minMax As MinMax, peakResults As SinglePeakResults,
                   values_per_metre As FemNoteValues, intervalStart As Double, intervalEnd As Double, peaksResults As List(Of SinglePeakResults))
        Me.New(bearing, minMax, peakResults, values_per_metre, peaksResults)
        m_IntervalStart = intervalStart
        m_IntervalEnd = intervalEnd
        ' Recomputed because the chained constructor built the gaps with the default range of 0 to
        ' the bearing length.
        m_Graps = GrapsBetweenIntervals(peaksResults)
    End Sub

    Public Overrides Sub Evaluated(values_per_Node As FemNoteValues)
        ' Window of ±0.25 around the peak; if clipped at one range end it is shifted to keep
        ' length 0.5, e.g. end 3.0 and peak 2.9 give 2.5–3.0.
        Dim start As Double = Math.Max(m_IntervalStart, (m_peakResults.DistanceToPeak - m_IntervalWithPerSide))
        Dim [end] As Double = Math.Min(m_IntervalEnd, (m_peakResults.DistanceToPeak + m_IntervalWithPerSide))
        If m_IntervalStart > ((m_peakResults.DistanceToPeak - m_IntervalWithPerSide)) Then
            [end] = start + m_intervalLength
        End If
        If m_IntervalEnd < ((m_peakResults.DistanceToPeak + m_IntervalWithPerSide)) Then
            start = [end] - m_intervalLength
        End If
        ' Evaluates the window's positive and negative sums starting at start over
        ' m_intervalLength.
        Dim peakStrategy = New FemSumPositivSumNegativPerSupportInterval(m_FEBearing, start, m_intervalLength)
        CType(peakStrategy, IFemSupportReactionEvaluationStategy).Evaluated(values_per_Node)
        Dim resultsPeak = CType(peakStrategy, IFemSupportReactionEvaluationStategy).Result
        ' Dividing by the 0.5 window length turns the window result into a value per unit of
        ' length.
        resultsPeak.Max /= m_intervalLength
        resultsPeak.Min /= m_intervalLength
        Select Case m_peakResults.ExtremeValueType
            Case EExtremeValueType.Min
                ' Clamps a negative peak between 75% and 100% of itself; e.g. peak -100 and window
                ' value -60 give -75.
                mResult.Min = Math.Max(Math.Min(resultsPeak.Min, 0.75 * m_peakResults.PeakValue), m_peakResults.PeakValue)
            Case EExtremeValueType.Max
                ' Same clamp for a positive peak; e.g. peak 100 with window 60 gives 75, and with
                ' window 120 gives 100.
                mResult.Max = Math.Min(Math.Max(resultsPeak.Max, 0.75 * m_peakResults.PeakValue), m_peakResults.PeakValue)
        End Select
        ' Outside all peak windows the plain per-metre maximum still counts, so the extreme can
        ' only grow from the clamped peak value.
        For Each interval In m_Graps
            Dim mstrategy = New FemMaximumPerSupportInterval(m_FEBearing, interval.Start, interval.Length)
            mstrategy.Evaluated(m_values_per_metre)
            Select Case m_peakResults.ExtremeValueType
                Case EExtremeValueType.Min
                    mResult.Min = Math.Min(mResult.Min, CType(mstrategy, FemSupportReactionEvaluationStategy).Result.Min)
                Case EExtremeValueType.Max
                    mResult.Max = Math.Max(mResult.Max, CType(mstrategy, FemSupportReactionEvaluationStategy).Result.Max)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Builds one clipped window per peak with the same rules as Evaluated, then returns the
    ''' uncovered stretches of the evaluation range.
    ''' </summary>
    Private Function GrapsBetweenIntervals(peaksResults As List(Of SinglePeakResults)) As List(Of Interval)
        Dim result = New List(Of Interval)()
        Dim graphIntervals = New List(Of Interval)()
        For Each peakR In peaksResults
            Dim start = Math.Max(m_IntervalStart, peakR.DistanceToPeak - m_IntervalWithPerSide)
            Dim [end] = Math.Min(m_IntervalEnd, peakR.DistanceToPeak + m_IntervalWithPerSide)
            If m_IntervalStart > ((peakR.DistanceToPeak - m_IntervalWithPerSide)) Then
                [end] = start + m_intervalLength
            End If
            If m_IntervalEnd < ((peakR.DistanceToPeak + m_IntervalWithPerSide)) Then
                start = [end] - m_intervalLength
            End If
            Dim newInterval As New Interval()
            newInterval.Start = start
            newInterval.End_ = [end]
            graphIntervals.Add(newInterval)
        Next
        ' Walks the windows in peak-list order; e.g. range 0–3 with windows 0.75–1.25 and 2.0–2.5
        ' gives gaps 0–0.75, 1.25–2.0 and 2.5–3.0.
        Dim current = m_IntervalStart
        For Each interval In graphIntervals
            If current < interval.Start Then
                Dim intervalGrap As New Interval()
                intervalGrap.Start = current
                intervalGrap.End_ = interval.Start
                result.Add(intervalGrap)
            End If
            current = interval.End_
        Next
        ' Adds the tail gap after the last window, or the whole range if there are no peaks.
        If current < m_IntervalEnd Then
            Dim intervalGrap = New Interval()
            intervalGrap.Start = current
            intervalGrap.End_ = m_IntervalEnd
            result.Add(intervalGrap)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Simple start/end pair used for peak windows and gaps; Length is derived, not stored.
    ''' </summary>
    Public Class Interval
        Public Property Start As Double

        Public Property End_ As Double

        Public ReadOnly Property Length As Double
            Get
                Return End_ - Start
            End Get
        End Property
    End Class
End Class

''' <summary>
''' Describes one isolated extreme found on the bearing: its distance from the first node, its value
''' and whether it is a max or a min.
''' </summary>
Public Class SinglePeakResults

    Public Property HasPeak As Boolean

    Public Property DistanceToPeak As Double

    Public Property PeakValue As Double

    Public Property ExtremeValueType As EExtremeValueType

    ''' <summary>
    ''' Defaults mark no peak found; ExtremeValueType keeps its default enum value.
    ''' </summary>
    Sub New()
        HasPeak = False
        DistanceToPeak = -1.0
        PeakValue = 0.0
    End Sub
End Class

''' <summary>
''' Base for laying-section strategies whose subclasses build the element lists for one-piece or
''' multi-piece bearings.
''' </summary>
Public MustInherit Class HTLayingSectionStrategy_Base
    Implements ILayingSectionStrategy

    Protected m_serviceContainer As System.IServiceProvider

    ''' <summary>
    ''' Only set by subclasses; the base class never changes it.
    ''' </summary>
    Protected m_IsSuccessful As Boolean

    Protected m_staticForce As IStaticForces

    Protected m_Elements As List(Of ISelectableHitElement)
    Protected m_ElementsX, m_ElementsY As List(Of ISelectableHitElement)

    Public Sub New(serviceContainer As System.IServiceProvider)
        m_serviceContainer = serviceContainer
    End Sub

    Public ReadOnly Property IsSuccessful As Boolean
        Get
            Return m_IsSuccessful
        End Get
    End Property

    Public Property Direction As String Implements ILayingSectionStrategy.Direction

    Public Property BearingProperties As IBearingProperties Implements ILayingSectionStrategy.BearingProperties

    Public ReadOnly Property StaticForces As IStaticForces Implements ILayingSectionStrategy.StaticForces
        Get
            Return m_staticForce
        End Get
    End Property

    Public ReadOnly Property ElementsX As List(Of ISelectableHitElement)
        Get
            Return m_ElementsX
        End Get
    End Property

    Public ReadOnly Property ElementsY As List(Of ISelectableHitElement)
        Get
            Return m_ElementsY
        End Get
    End Property

    ''' <summary>
    ''' Reads the piece type from the current model's bearing and runs exactly one of the two
    ''' generation methods.
    ''' </summary>
    Public Sub Start()
        Dim service As IViewController = m_serviceContainer.GetService(Of SellaVia.Common.IViewController)()
        Dim HTPieceType As BearingPieceType = CType(CType(service, IController).Model, Project.HitPosition).Bearing.GetComponent(Of Project.HitBearingBase)().Piece
        If HTPieceType = BearingPieceType.OnePiece Then
            GenerateOnePieceBearing()
        Else
            GenerateMultiPieceBearing()
        End If
    End Sub

    Protected MustOverride Sub GenerateOnePieceBearing()

    Protected MustOverride Sub GenerateMultiPieceBearing()

    ''' <summary>
    ''' Returns whatever the subclass stored in m_Elements, which is Nothing until a generation
    ''' method sets it.
    ''' </summary>
    Public Function GetElementList() As List(Of ISelectableHitElement) Implements ILayingSectionStrategy.GetElementList
        Return m_Elements
    End Function
End Class
