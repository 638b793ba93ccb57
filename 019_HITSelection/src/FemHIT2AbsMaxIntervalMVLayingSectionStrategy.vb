' Limits the moment and shear extremes of a FEM bearing to one interval along it, then refines
' them with a search for single peaks. GetSupportReactionMinMax first evaluates the "_m"
' combination values of both forces with an interval evaluator. It then passes each force to
' ConsiderFemSupportSinglePeak, which asks FemSupportHasSinglePeak_Max and _Min for local extremes
' inside the interval and re-evaluates each peak with a smoothed evaluator. The peak searches find
' the interval's end nodes through GetFirstNodeInInterval and GetLastNodeInInterval, and read
' values between nodes through GetValue. Every position is a straight-line distance from the
' bearing's first node, and the interval start and length are divided by 1000 before being
' compared with it. The steps share state through the base fields m_FEBearing and
' m_SupportReaction, and each evaluation replaces m_SupportReaction.
Imports SellaVia.FEM
Imports SellaVia.Math
Imports HIT.Contract.Sc
Imports SellaVia.Common.Util
Imports HIT.Contract

''' <summary>
''' Serializable, so the two interval fields below are serialized together with the base class
''' state.
''' </summary>
<Serializable()>
Public Class FemHIT2AbsMaxIntervalMVLayingSectionStrategy
    Inherits FemHIT2AbsMaxMVLayingSectionStrategy
#Region "Fields"
    ''' <summary>
    ''' Interval start in the caller's unit; every use divides it by 1000 to compare it with node
    ''' distances.
    ''' </summary>
    Private _IntervalStart As Double
    ''' <summary>
    ''' Interval length in the same unit as the start; the end of the interval is (start + length) /
    ''' 1000.
    ''' </summary>
    Private _IntervalLength As Double

#End Region

#Region "Properties"
    Public ReadOnly Property IntervalStart As Double
        Get
            Return _IntervalStart
        End Get
    End Property
    Public ReadOnly Property IntervalLength As Double
        Get
            Return _IntervalLength
        End Get
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' The base constructor receives the filters; the interval is stored only in this class.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider, femBearing As FemBearing, sync As GeoFEMSynchronization, intervalStart As Double, intervalLength As Double, filters As IList(Of String))
        MyBase.New(serviceContainer, femBearing, sync, filters)
        _IntervalStart = intervalStart
        _IntervalLength = intervalLength
    End Sub

#End Region

#Region "Functions"

    Protected Overrides Sub GetSupportReactionMinMax(ByRef m As SellaVia.FEM.MinMax, ByRef v As SellaVia.FEM.MinMax, combiGroupIndex As Integer)
        ' A new interval evaluator is built on every call and also set as the bearing's evaluation
        ' strategy. It receives start and length, not start and end: for start 1500 and length
        ' 1000 it gets 1.5 and 1.0.
        MyBase.m_SupportReaction = New FemMaximumPerSupportInterval(MyBase.m_FEBearing, _IntervalStart / 1000, _IntervalLength / 1000)
        MyBase.m_FEBearing.SupportReactionEvaluationStategy = MyBase.m_SupportReaction
        ' The same evaluator is used for both forces, so v is read from Result before the "M_m"
        ' series is evaluated.
        MyBase.m_SupportReaction.Evaluated(MyBase.m_FEBearing.CombinationValueList("Vz_m").ExFromGroup(combiGroupIndex))
        v = MyBase.m_SupportReaction.Result
        MyBase.m_SupportReaction.Evaluated(MyBase.m_FEBearing.CombinationValueList("M_m").ExFromGroup(combiGroupIndex))
        m = MyBase.m_SupportReaction.Result

        ' The interval results in v and m are only starting values, because the single-peak pass
        ' can overwrite their Max and Min. That pass also replaces m_SupportReaction, while the
        ' bearing keeps the interval strategy set above.
        ConsiderFemSupportSinglePeak("Vz", v, combiGroupIndex)
        ConsiderFemSupportSinglePeak("M", m, combiGroupIndex)
    End Sub
    ''' <summary>
    ''' Peaks are searched on the "&lt;force&gt;_m" series, but each smoothed evaluator is run on
    ''' the plain force series. Max is refined first and Min second.
    ''' </summary>
    Protected Overrides Sub ConsiderFemSupportSinglePeak(force As String, ByRef minMax As SellaVia.FEM.MinMax, combiGroupIndex As Integer)
        Dim SupportMinMaxValue As FemNoteValues = MyBase.m_FEBearing.CombinationValueList(String.Format("{0}_m", force)).ExFromGroup(combiGroupIndex)
        Dim listOfMaximumValues As List(Of SinglePeakResults) = FemSupportHasSinglePeak_Max(SupportMinMaxValue)

        ' Starts at Double.MinValue, so the first peak's result always wins. With no peaks the
        ' loop body never runs, and minMax.Max keeps the interval value.
        Dim foundMax As Double = Double.MinValue

        For Each spr As SinglePeakResults In listOfMaximumValues
            ' The smoothed evaluator receives the whole peak list and absolute start and end
            ' distances; start 1500 and length 1000 become 1.5 and 2.5.
            MyBase.m_SupportReaction = New FemMaximumSmoothedPerSupport(MyBase.m_FEBearing, minMax, spr, SupportMinMaxValue, IntervalStart / 1000, (IntervalStart + IntervalLength) / 1000, listOfMaximumValues)
            Dim values As FemNoteValues = MyBase.m_FEBearing.CombinationValueList(force).ExFromGroup(combiGroupIndex)
            MyBase.m_SupportReaction.Evaluated(values)
            foundMax = Math.Max(foundMax, MyBase.m_SupportReaction.Result.Max)

            ' Assigned on every pass, so after the last peak minMax.Max holds the largest result
            ' over all peaks; results 4.0 then 3.2 leave 4.0.
            minMax.Max = foundMax
        Next

        ' The Min pass runs after the Max pass, so the minMax given to its evaluators already
        ' carries the refined Max.
        listOfMaximumValues = FemSupportHasSinglePeak_Min(SupportMinMaxValue)
        Dim foundMin As Double = Double.MaxValue

        For Each spr As SinglePeakResults In listOfMaximumValues
            MyBase.m_SupportReaction = New FemMaximumSmoothedPerSupport(MyBase.m_FEBearing, minMax, spr, SupportMinMaxValue, IntervalStart / 1000, (IntervalStart + IntervalLength) / 1000, listOfMaximumValues)
            Dim values As FemNoteValues = MyBase.m_FEBearing.CombinationValueList(force).ExFromGroup(combiGroupIndex)
            MyBase.m_SupportReaction.Evaluated(values)
            foundMin = Math.Min(foundMin, MyBase.m_SupportReaction.Result.Min)
            minMax.Min = foundMin
        Next
    End Sub


    ''' <summary>
    ''' checks, if the extremal value of the interval input has a single max
    ''' </summary>
    ''' <param name="values">list of values of actual interval</param>
    ''' <returns>list of the single maximum peaks found in the interval</returns>
    ''' <remarks>serves only as role-model for interval check</remarks>
    Protected Overrides Function FemSupportHasSinglePeak_Max(values As FemNoteValues) As List(Of SinglePeakResults)
        ' Bearing node numbers are 1-based, while values.Note is 0-based, so node i's value is
        ' values.Note(i - 1). Every index shift below follows from this.
        Dim toReturn As New List(Of SinglePeakResults)

        If values.Count = 0 Then Return toReturn

        'very simplified
        'this algorithm only supports intervals, that have different starting-values compared to the follow-up values
        'This means, that following constellation is NOT considered by the algorithm
        'start----> End: [ ] <--------End

        Dim fem As FiniteElemente = FiniteElemente.GetInstance()


        Dim startLength As Double = IntervalStart / 1000
        Dim endLength As Double = (IntervalStart + IntervalLength) / 1000

        'get coordinates of first point
        Dim firstY As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).Y
        Dim firstX As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).X

        ' Example: nodes 1 to 7 lie at 0, 0.5, 1.0, 1.5, 2.0, 2.5 and 3.0, with start 1.5 and end
        ' 2.5. The first node is then 4 (1.5 > 1.499), the last is 6 (2.5 < 2.501), and node 5 is
        ' the only inner node.
        Dim indexFirst As Integer = Me.GetFirstNodeInInterval(startLength)
        Dim indexLast As Integer = Me.GetLastNodeInInterval(endLength)

        ' At least one node must lie strictly between the first and the last, so that the inner
        ' loop and the neighbour lookups at both ends have a node on each side.
        If indexLast - indexFirst < 2 Then Return toReturn

        'check if first node in interval has already flattened max or is starting higher and is falling

        Dim lenActualNote As Double = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(indexFirst)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(indexFirst)).Y - firstY) ^ 2)
        ' The same 0.001 tolerance as in the node search decides whether the interval starts
        ' exactly at a node.
        If Math.Abs(startLength - lenActualNote) < 0.001 Then 'startingpoint is on note-position
            'check Max-interval starts maximal and is falling
            Dim nextIndex As Integer = indexFirst - 1
            ' nextIndex is the value slot of node indexFirst itself. It is compared only with the
            ' following node, so a start node that already lies on a falling or flat slope counts
            ' as a peak.
            If Me.CheckMaxAgainstNext(values.Note(nextIndex).Max, values.Note(nextIndex + 1).Max) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Max}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(nextIndex).Max
                toReturn.Add(res)
            End If
        Else 'startpoint is on 'random' position
            'check max-interval starts random on rising or flattened flange
            Dim maxAtStartPoint As Double = Me.GetValue(values, startLength, FemCombinationValues.ValueType.Max)

            ' This is the value slot of indexFirst, the first node inside the interval, whose
            ' distance is lenActualNote.
            Dim indexPreviusNode As Integer = indexFirst - 1

            ' The first inner node is a peak when it beats both the interpolated start value and
            ' the node after it. And evaluates both checks.
            If Me.CheckMaxAgainstNext(values.Note(indexPreviusNode).Max, maxAtStartPoint) And Me.CheckMaxAgainstNext(values.Note(indexPreviusNode).Max, values.Note(indexPreviusNode + 1).Max) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Max}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(indexPreviusNode).Max
                toReturn.Add(res)
            End If
            'check Max-Interval starts random and is falling
            If Me.CheckMaxAgainstNext(maxAtStartPoint, values.Note(indexPreviusNode).Max) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Max}
                res.DistanceToPeak = startLength
                res.PeakValue = maxAtStartPoint
                toReturn.Add(res)
            End If
        End If

        'inner nodes of the interval
        For index = indexFirst + 1 To indexLast - 1
            ' checkIndex is node index's value slot, so checkIndex - 1 and checkIndex + 1 are
            ' nodes index - 1 and index + 1. A value that beats both is a local maximum, recorded
            ' at that node's distance.
            Dim checkIndex As Integer = index - 1

            If Me.CheckMaxAgainstNext(values.Note(checkIndex).Max, values.Note(checkIndex - 1).Max) And Me.CheckMaxAgainstNext(values.Note(checkIndex).Max, values.Note(checkIndex + 1).Max) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Max}
                Dim actLen As Double = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(index)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(index)).Y - firstY) ^ 2)
                res.DistanceToPeak = actLen
                res.PeakValue = values.Note(checkIndex).Max
                toReturn.Add(res)
            End If
        Next

        'Check if last node is extremal or the interval ends just randomly on rising or falling flange
        lenActualNote = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(indexLast)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(indexLast)).Y - firstY) ^ 2)
        If Math.Abs(endLength - lenActualNote) < 0.001 Then 'endpoint is on note-position
            Dim checkIndex As Integer = indexLast - 1
            ' When the end falls on a node, that node only has to beat its predecessor, mirroring
            ' the start case.
            If Me.CheckMaxAgainstNext(values.Note(checkIndex).Max, values.Note(checkIndex - 1).Max) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Max}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(checkIndex).Max
                toReturn.Add(res)
            End If
        Else 'endpoint is on 'random' position
            'check Max-interval ends random on rising or flattened flange
            Dim maxAtEndPoint As Double = Me.GetValue(values, endLength, FemCombinationValues.ValueType.Max)
            Dim checkIndex As Integer = indexLast - 1
            ' The last inner node is a peak if it beats both the interpolated end value and its
            ' predecessor; its distance is lenActualNote from above.
            If Me.CheckMaxAgainstNext(values.Note(checkIndex).Max, maxAtEndPoint) And Me.CheckMaxAgainstNext(values.Note(checkIndex).Max, values.Note(checkIndex - 1).Max) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Max}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(checkIndex).Max
                toReturn.Add(res)
            End If
            'check or max-interval ends random and is rising 
            If Me.CheckMaxAgainstNext(maxAtEndPoint, values.Note(checkIndex).Max) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Max}
                res.DistanceToPeak = endLength
                res.PeakValue = maxAtEndPoint
                toReturn.Add(res)
            End If
        End If
        ' The list can hold several entries, including both a boundary node and the boundary point
        ' itself.
        Return toReturn
    End Function


    ''' <summary>
    ''' checks, if the extremal value of the smallest interval has a single min
    ''' </summary>
    ''' <param name="values">list of values of actual interval</param>
    ''' <returns>list of the single minimum peaks found in the interval</returns>
    ''' <remarks>serves only as role-model for interval check</remarks>
    Protected Overrides Function FemSupportHasSinglePeak_Min(values As FemNoteValues) As List(Of SinglePeakResults)
        ' Mirrors the Max search step by step, using Min slots and CheckMinAgainstNext, so a
        ' change to one search usually belongs in the other too.
        Dim toReturn As New List(Of SinglePeakResults)

        If values.Count = 0 Then Return toReturn

        'very simplified
        'this algorithm only supports intervals, that have different starting-values compared to the follow-up values
        'This means, that following constellation is NOT considered by the algorithm
        'start----> End: [ ] <--------End

        Dim fem As FiniteElemente = FiniteElemente.GetInstance()


        Dim startLength As Double = IntervalStart / 1000
        Dim endLength As Double = (IntervalStart + IntervalLength) / 1000

        'get coordinates of first point
        Dim firstY As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).Y
        Dim firstX As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).X

        Dim indexFirst As Integer = Me.GetFirstNodeInInterval(startLength)
        Dim indexLast As Integer = Me.GetLastNodeInInterval(endLength)

        ' Same guard as in the Max search: it needs at least one inner node so that each boundary
        ' check has neighbours.
        If indexLast - indexFirst < 2 Then Return toReturn

        'check if first node in interval has already flattened min or is starting lower and is rising

        Dim lenActualNote As Double = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(indexFirst)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(indexFirst)).Y - firstY) ^ 2)
        If Math.Abs(startLength - lenActualNote) < 0.001 Then 'startingpoint is on note-position
            'check Min-interval starts minimal and is rising
            Dim nextIndex As Integer = indexFirst - 1
            ' A start node counts as a minimum when CheckMinAgainstNext accepts it against the
            ' next node, i.e. the curve rises or stays flat after it.
            If Me.CheckMinAgainstNext(values.Note(nextIndex).Min, values.Note(nextIndex + 1).Min) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Min}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(nextIndex).Min
                toReturn.Add(res)
            End If
        Else 'startpoint is on 'random' position
            'check min-interval starts random on falling or flattened flange
            Dim minAtStartPoint As Double = Me.GetValue(values, startLength, FemCombinationValues.ValueType.Min)

            Dim indexPreviusNode As Integer = indexFirst - 1

            ' The first inner node (slot indexFirst - 1) is a minimum when it passes against both
            ' the interpolated start value and the node after it.
            If Me.CheckMinAgainstNext(values.Note(indexPreviusNode).Min, minAtStartPoint) And Me.CheckMinAgainstNext(values.Note(indexPreviusNode).Min, values.Note(indexPreviusNode + 1).Min) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Min}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(indexPreviusNode).Min
                toReturn.Add(res)
            End If
            'check Min-Interval starts random and is rising
            If Me.CheckMinAgainstNext(minAtStartPoint, values.Note(indexPreviusNode).Min) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Min}
                res.DistanceToPeak = startLength
                res.PeakValue = minAtStartPoint
                toReturn.Add(res)
            End If
        End If

        'inner nodes of the interval
        For index = indexFirst + 1 To indexLast - 1
            Dim checkIndex As Integer = index - 1

            ' Example: if nodes 4, 5 and 6 hold Min values 2.0, 1.4 and 1.9, and
            ' CheckMinAgainstNext accepts 1.4 against both neighbours, node 5 is added at its
            ' distance.
            If Me.CheckMinAgainstNext(values.Note(checkIndex).Min, values.Note(checkIndex - 1).Min) And Me.CheckMinAgainstNext(values.Note(checkIndex).Min, values.Note(checkIndex + 1).Min) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Min}
                Dim actLen As Double = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(index)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(index)).Y - firstY) ^ 2)
                res.DistanceToPeak = actLen
                res.PeakValue = values.Note(checkIndex).Min
                toReturn.Add(res)
            End If
        Next

        'Check if last node is extremal or the interval ends just randomly on falling or rising flange
        lenActualNote = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(indexLast)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(indexLast)).Y - firstY) ^ 2)
        If Math.Abs(endLength - lenActualNote) < 0.001 Then 'endpoint is on note-position
            Dim checkIndex As Integer = indexLast - 1
            If Me.CheckMinAgainstNext(values.Note(checkIndex).Min, values.Note(checkIndex - 1).Min) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Min}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(checkIndex).Min
                toReturn.Add(res)
            End If
        Else 'endpoint is on 'random' position
            'check Min-interval ends random on falling or flattened flange
            Dim minAtEndPoint As Double = Me.GetValue(values, endLength, FemCombinationValues.ValueType.Min)
            Dim checkIndex As Integer = indexLast - 1
            ' The last inner node is a minimum when it passes against both the interpolated end
            ' value and its predecessor.
            If Me.CheckMinAgainstNext(values.Note(checkIndex).Min, minAtEndPoint) And Me.CheckMinAgainstNext(values.Note(checkIndex).Min, values.Note(checkIndex - 1).Min) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Min}
                res.DistanceToPeak = lenActualNote
                res.PeakValue = values.Note(checkIndex).Min
                toReturn.Add(res)
            End If
            'check or min-interval ends random and is rising 
            If Me.CheckMinAgainstNext(minAtEndPoint, values.Note(checkIndex).Min) Then
                Dim res As SinglePeakResults = New SinglePeakResults() With {.HasPeak = True, .ExtremeValueType = EExtremeValueType.Min}
                res.DistanceToPeak = endLength
                res.PeakValue = minAtEndPoint
                toReturn.Add(res)
            End If
        End If
        Return toReturn
    End Function

    ''' <summary>
    ''' Returns the Min or Max value at distance x by finding the pair of consecutive nodes whose
    ''' distances enclose x and interpolating between their values.
    ''' </summary>
    Private Function GetValue(values As FemNoteValues, x As Double, minMaxType As FemCombinationValues.ValueType) As Double
        Dim fem As FiniteElemente = FiniteElemente.GetInstance()
        Dim lenLeft As Double = 0
        Dim lenRight As Double = 0


        Dim firstX As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).X
        Dim firstY As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).Y

        ' lenLeft first holds the last node's distance, used as an upper bound. Beyond it the last
        ' node's value is returned, and below zero the first node's, with no extrapolation.
        lenLeft = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(Me.m_FEBearing.Count)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(Me.m_FEBearing.Count)).Y - firstY) ^ 2)
        If x > lenLeft Then
            Return values.Note(Me.m_FEBearing.Count - 1, minMaxType)
        ElseIf x < 0.0 Then
            Return values.Note(0, minMaxType)
        End If

        ' Pair index uses the distances of nodes index and index + 1 with values Note(index - 1)
        ' and Note(index). For example, pair 4 uses nodes 4 and 5 and slots 3 and 4.
        For index As Integer = 1 To Me.m_FEBearing.Count - 1

            lenLeft = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(index)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(index)).Y - firstY) ^ 2)
            lenRight = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(index + 1)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(index + 1)).Y - firstY) ^ 2)
            If x >= lenLeft And x <= lenRight Then
                Return SellaVia.HelpFunction.Interpolation(lenLeft, values.Note(index - 1, minMaxType), lenRight, values.Note(index, minMaxType), x)
            End If

        Next

        ' Reached only when no pair enclosed x. A Count of 1 skips the loop and leaves lenRight at
        ' 0; otherwise anything not within 0.00001 of the last distance throws.
        If Math.Abs(x - lenRight) < 0.00001 Then
            Return SellaVia.HelpFunction.Interpolation(lenLeft, values.Note(Me.m_FEBearing.Count - 2, minMaxType), lenRight, values.Note(Me.m_FEBearing.Count - 1, minMaxType), x)
        Else
            Throw New Exception("no return value")
        End If
    End Function

    ''' <summary>
    ''' Returns the 1-based number of the first node whose distance exceeds the bound minus 0.001,
    ''' so a node up to 0.001 before the start still counts. Returns -1 when no node qualifies.
    ''' </summary>
    Private Function GetFirstNodeInInterval(lengthToStartInterval As Double) As Integer
        Dim fem As FiniteElemente = FiniteElemente.GetInstance()
        Dim firstY As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).Y
        Dim firstX As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).X
        For index As Integer = 1 To Me.m_FEBearing.Count
            Dim actLen As Double = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(index)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(index)).Y - firstY) ^ 2)
            If actLen > lengthToStartInterval - 0.001 Then
                Return index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Scans every node and keeps the last one whose distance is below the bound plus 0.001, so the
    ''' result is the highest-numbered match. Returns -1 when no node qualifies.
    ''' </summary>
    Private Function GetLastNodeInInterval(lengthToEndInterval As Double) As Integer
        Dim fem As FiniteElemente = FiniteElemente.GetInstance()
        Dim firstY As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).Y
        Dim firstX As Double = fem.Knoten(Me.m_FEBearing.KnotenNr(1)).X
        Dim index As Integer = -1
        For innerIndex As Integer = 1 To Me.m_FEBearing.Count
            Dim actLen As Double = Math.Sqrt((fem.Knoten(Me.m_FEBearing.KnotenNr(innerIndex)).X - firstX) ^ 2 + (fem.Knoten(Me.m_FEBearing.KnotenNr(innerIndex)).Y - firstY) ^ 2)
            If actLen < lengthToEndInterval + 0.001 Then
                index = innerIndex
            End If
        Next
        Return index
    End Function

#End Region

End Class
