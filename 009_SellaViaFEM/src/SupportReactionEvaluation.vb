''' <summary>
''' Reduces the per-node minimum and maximum support reactions of one bearing to a single Min/Max
''' pair through interchangeable strategies. A caller calls Evaluated with the node values, then
''' reads Result. The abstract base holds the bearing and the result, and each subclass overwrites
''' the protected result field. Two strategies take the envelope (smallest Min, largest Max) and two
''' sum positive maxima and negative minima. The interval variants count only nodes whose
''' straight-line distance from the bearing's first node lies in a given range.
''' </summary>
Public Interface IFemSupportReactionEvaluationStategy

    Property Bearing As FemBearing
    ReadOnly Property Result As MinMax

    Sub Evaluated(ByVal Values As FemNoteValues)


End Interface

Public MustInherit Class FemSupportReactionEvaluationStategy
    Implements IFemSupportReactionEvaluationStategy

    Private mBearing As FemBearing
    Property Bearing As FemBearing Implements IFemSupportReactionEvaluationStategy.Bearing
        Get
            Return mBearing
        End Get
        Set(ByVal Value As FemBearing)
            mBearing = Value
        End Set
    End Property

    Protected mResult As MinMax
    ReadOnly Property Result As MinMax Implements IFemSupportReactionEvaluationStategy.Result
        Get
            Return mResult
        End Get
    End Property

    Protected Sub New()

    End Sub

    MustOverride Sub Evaluated(ByVal Values As FemNoteValues) Implements IFemSupportReactionEvaluationStategy.Evaluated

End Class

Public Class FemMaximumPerSupport
    Inherits FemSupportReactionEvaluationStategy

    Sub New()
        MyBase.New
    End Sub

    Overrides Sub Evaluated(ByVal Values As FemNoteValues)

        ' Reset first so an empty value list yields Min = Max = 0.
        mResult.Min = 0
        mResult.Max = 0

        If Values.Count = 0 Then
            Exit Sub
        End If

        For i As Integer = 0 To Values.Count - 1

            ' The first node seeds both bounds, so the result need not include zero; e.g. nodes
            ' (-2, 5) and (-7, 3) give Min -7 and Max 5.
            If i = 0 Then
                mResult.Min = Values.Note(0).Min
                mResult.Max = Values.Note(0).Max

            Else

                If Values.Note(i).Min < mResult.Min Then
                    mResult.Min = Values.Note(i).Min
                End If

                If Values.Note(i).Max > mResult.Max Then
                    mResult.Max = Values.Note(i).Max
                End If

            End If

        Next

    End Sub

End Class

Public Class FemSumPositivSumNegativPerSupport
    Inherits FemSupportReactionEvaluationStategy

    Sub New()
        MyBase.New
    End Sub

    Overrides Sub Evaluated(ByVal Values As FemNoteValues)

        mResult.Min = 0
        mResult.Max = 0

        If Values.Count = 0 Then
            Exit Sub
        End If

        ' Only positive maxima add to Max and only negative minima add to Min; e.g. nodes (-2, 5),
        ' (1, 3), (-7, -1) give Max 8 and Min -9.
        For i As Integer = 0 To Values.Count - 1

            If Values.Note(i).Max > 0.0 Then
                mResult.Max += Values.Note(i).Max
            End If

            If Values.Note(i).Min < 0.0 Then
                mResult.Min += Values.Note(i).Min
            End If

        Next

    End Sub


End Class

Public Class FemMaximumPerSupportInterval
    Inherits FemSupportReactionEvaluationStategy

    Private _lStart As Double
    Private _IntervalLength As Double
    ''' <summary>
    ''' Bearing given to the constructor; Evaluated and GetValue use this rather than the inherited
    ''' Bearing property.
    ''' </summary>
    Private _Bearing As FemBearing
    Private FEM As FiniteElemente = FiniteElemente.GetInstance
    ''' <summary>
    ''' Assigned in Evaluated so GetValue can read the values, which means GetValue must run only
    ''' after that assignment.
    ''' </summary>
    Private _Values As FemNoteValues

    Sub New(ByVal bearing As FemBearing, ByVal lStart As Double, ByVal IntervalLength As Double)
        MyBase.New
        _Bearing = bearing
        _lStart = lStart
        _IntervalLength = IntervalLength
    End Sub

    Overrides Sub Evaluated(ByVal Values As FemNoteValues)

        ' With no values the previous Result is left as it was, whereas the non-interval
        ' strategies reset it to zero.
        If Values.Count = 0 Then
            Exit Sub
        End If

        Dim lEnd As Double = _lStart + _IntervalLength

        _Values = Values

        ' The interval ends usually fall between nodes, so both bounds start from values
        ' interpolated at lStart and lEnd before the nodes inside are compared.
        mResult.Min = System.Math.Min(GetValue(_lStart, FemCombinationValues.ValueType.Min), GetValue(lEnd, FemCombinationValues.ValueType.Min))
        mResult.Max = System.Math.Max(GetValue(_lStart, FemCombinationValues.ValueType.Max), GetValue(lEnd, FemCombinationValues.ValueType.Max))

        Dim x1 As Double = FEM.Knoten(_Bearing.KnotenNr(1)).X
        Dim y1 As Double = FEM.Knoten(_Bearing.KnotenNr(1)).Y
        Dim r As Double = 0

        ' Bearing nodes are numbered from 1 while Values is indexed from 0, so node i pairs with
        ' Note(i - 1); r is the straight-line distance from node 1, and the loop stops before node
        ' Count.
        For i As Integer = 1 To _Bearing.Count - 1

            r = System.Math.Sqrt((FEM.Knoten(_Bearing.KnotenNr(i)).X - x1) ^ 2 + (FEM.Knoten(_Bearing.KnotenNr(i)).Y - y1) ^ 2)

            If r >= _lStart And r <= lEnd Then

                If Values.Note(i - 1).Min < mResult.Min Then
                    mResult.Min = Values.Note(i - 1).Min
                End If

                If Values.Note(i - 1).Max > mResult.Max Then
                    mResult.Max = Values.Note(i - 1).Max
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns the Min or Max value at distance x from the first bearing node: the last node's
    ''' value beyond the far end, the first node's value below zero, otherwise an interpolation
    ''' between the two consecutive nodes whose distances bracket x.
    ''' </summary>
    Private Function GetValue(ByVal x As Double, ByVal minMaxType As FemCombinationValues.ValueType) As Double

        Dim Value As Double
        Dim lNeighbour As Double = 0
        Dim rNeighbour As Double = 0
        Dim x1 As Double = FEM.Knoten(_Bearing.KnotenNr(1)).X
        Dim y1 As Double = FEM.Knoten(_Bearing.KnotenNr(1)).Y
        lNeighbour = System.Math.Sqrt((FEM.Knoten(_Bearing.KnotenNr(_Bearing.Count)).X - x1) ^ 2 + (FEM.Knoten(_Bearing.KnotenNr(_Bearing.Count)).Y - y1) ^ 2)

        If x > lNeighbour Then
            Value = _Values.Note(_Bearing.Count - 1, minMaxType)
            Return Value
        End If

        If x < 0.0 Then
            Value = _Values.Note(0, minMaxType)
            Return Value
        End If


        ' E.g. nodes at distances 0, 2 and 4 with x = 3: the pair (2, 4) brackets x, so the value
        ' is interpolated between Note(1) and Note(2).
        For i As Integer = 1 To _Bearing.Count - 1

            lNeighbour = System.Math.Sqrt((FEM.Knoten(_Bearing.KnotenNr(i)).X - x1) ^ 2 + (FEM.Knoten(_Bearing.KnotenNr(i)).Y - y1) ^ 2)
            rNeighbour = System.Math.Sqrt((FEM.Knoten(_Bearing.KnotenNr(i + 1)).X - x1) ^ 2 + (FEM.Knoten(_Bearing.KnotenNr(i + 1)).Y - y1) ^ 2)

            If x >= lNeighbour And x <= rNeighbour Then
                Value = HelpFunction.Interpolation(lNeighbour, _Values.Note(i - 1, minMaxType), rNeighbour, _Values.Note(i, minMaxType), x)
                Return Value
            End If

        Next

        ' Accepts an x within 1e-5 of the last pair's far node that failed the bracket test; any
        ' other unbracketed x throws.
        If System.Math.Abs(x - rNeighbour) < 0.00001 Then
            Value = HelpFunction.Interpolation(lNeighbour, _Values.Note(_Bearing.Count - 2, minMaxType), rNeighbour, _Values.Note(_Bearing.Count - 1, minMaxType), x)
            Return Value
        End If

        Throw New System.Exception("no return value")

    End Function

End Class

Public Class FemSumPositivSumNegativPerSupportInterval
    Inherits FemSupportReactionEvaluationStategy

    Private _lStart As Double
    Private _IntervalLength As Double
    Private _Bearing As FemBearing
    Private FEM As FiniteElemente = FiniteElemente.GetInstance

    Sub New(ByVal bearing As FemBearing, ByVal lStart As Double, ByVal IntervalLength As Double)
        MyBase.New

        _Bearing = bearing
        _lStart = lStart
        _IntervalLength = IntervalLength

    End Sub

    Overrides Sub Evaluated(ByVal Values As FemNoteValues)

        ' The tolerance widens both ends so boundary nodes survive rounding; e.g. lStart 2 and
        ' length 3 accept r from 1.999 to 5.001.
        Dim TOL As Double = 0.001

        If Values.Count = 0 Then
            Exit Sub
        End If

        Dim x1 As Double = FEM.Knoten(_Bearing.KnotenNr(1)).X
        Dim y1 As Double = FEM.Knoten(_Bearing.KnotenNr(1)).Y
        Dim r As Double = 0

        mResult.Min = 0
        mResult.Max = 0

        Dim rStart As Double = _lStart - TOL
        Dim rEnd As Double = _lStart + _IntervalLength + TOL

        ' Every node from 1 to Count is tested here, paired with Note(i) through the shifted index
        ' i + 1.
        For i As Integer = 0 To _Bearing.Count - 1

            r = System.Math.Sqrt((FEM.Knoten(_Bearing.KnotenNr(i + 1)).X - x1) ^ 2 + (FEM.Knoten(_Bearing.KnotenNr(i + 1)).Y - y1) ^ 2)

            If r >= rStart And r <= rEnd Then

                If Values.Note(i).Max > 0.0 Then
                    mResult.Max += Values.Note(i).Max
                End If

                If Values.Note(i).Min < 0.0 Then
                    mResult.Min += Values.Note(i).Min
                End If

            End If

        Next

    End Sub

End Class

Public Structure TrapezoidalLoad
    Public R As Double
    Public lR As Double
    Public q1 As Double
    Public q2 As Double

End Structure
