' Turns a matrix of per-load-case node values into minimum and maximum node values for each
' combination rule, then into envelopes over groups of those rules. The constructor evaluates
' every rule from FemBearingList: object-tree rules through their ILoadCombination, and all others
' by putting the matrix values into each formula text and running the shared parser. It then calls
' SetExCombination once per combination group, or once for a group of all rules when none are
' defined. Each call appends the group's node envelope, its extreme values and their node
' positions to three parallel lists, and Ex, ExValue and ExValuePlace read the first group.
Imports SellaVia.Calculation
Imports SellaVia.Math
Imports FentaVan.Calculation

Public Class FemCombinationValues
    ''' <summary>
    ''' One parser object is shared, so each evaluation sets Formula and reads IsError and Result
    ''' straight after.
    ''' </summary>
    Private MathParser As IMathFormulaParser = ADFormularParser.Obj
    Private mCombinations As New List(Of FemNoteValues)
    ''' <summary>
    ''' The rules are read from the FemBearingList singleton when the object is built, and their
    ''' order fixes the order of mCombinations.
    ''' </summary>
    Private mCombRules As List(Of SellaVia.Calculation.LoadCombination) = FemBearingList.GetInstance.CombinationRules

    Public ReadOnly Property ExList As List(Of FemNoteValues)
        Get
            Return _ExList
        End Get
    End Property
    ''' <summary>
    ''' _ExList, _ExValueList and _ExValuePlaceList each get one entry per group in the same order,
    ''' so index k of each list belongs to group k.
    ''' </summary>
    Private _ExList As New List(Of FemNoteValues)

    Public ReadOnly Property ExValueList As List(Of MinMax)
        Get
            Return _ExValueList
        End Get
    End Property
    Private _ExValueList As New List(Of MinMax)

    Public ReadOnly Property ExValuePlaceList As List(Of MinMax)
        Get
            Return _ExValuePlaceList
        End Get
    End Property
    Private _ExValuePlaceList As New List(Of MinMax)


    Public ReadOnly Property Combinations() As List(Of FemNoteValues)
        Get
            Return mCombinations
        End Get
    End Property

    Public ReadOnly Property Ex() As FemNoteValues
        Get
            Return _ExList.Item(0)
        End Get
    End Property
    ''' <summary>
    ''' Default property, so indexing an instance directly returns the envelope of that group.
    ''' </summary>
    Default Public ReadOnly Property ExFromGroup(index As Integer) As FemNoteValues
        Get
            Return _ExList.Item(index)
        End Get
    End Property

    Public ReadOnly Property ExValue() As MinMax
        Get
            Return _ExValueList.Item(0)
        End Get
    End Property
    Public ReadOnly Property ExValueFromGroup(index As Integer) As MinMax
        Get
            Return _ExValueList.Item(index)
        End Get
    End Property
    Public ReadOnly Property ExValuePlace() As MinMax
        Get
            Return _ExValuePlaceList.Item(0)
        End Get
    End Property
    Public ReadOnly Property ExValuePlaceFromGroup(index As Integer) As MinMax
        Get
            Return _ExValuePlaceList.Item(index)
        End Get
    End Property

    Public Enum ValueType
        Min = 0
        Max = 1
    End Enum

    ''' <summary>
    ''' Values is read from index 1 in both dimensions: the first index is the load case referenced
    ''' by the L1, L2... tokens, and the second is the node, stored at note index - 1.
    ''' </summary>
    Sub New(ByVal Values(,) As Double)

        For i As Integer = 0 To mCombRules.Count - 1
            Dim index As Integer
            ' GetUpperBound(1) is the highest node index, so for columns 0..n the note array has n
            ' entries.
            Dim nv As New FemNoteValues(Values.GetUpperBound(1))

            ' Only the exact LoadCombinationObjectTree type takes this branch; every other rule is
            ' evaluated from its formula texts.
            If (mCombRules.Item(i).[GetType]() Is GetType(LoadCombinationObjectTree)) Then
                Dim combi As ILoadCombination = CType(mCombRules.Item(i), LoadCombinationObjectTree).Combination
                For index = 1 To Values.GetUpperBound(1)
                    combi.SetReferenceLoadsFromMatrix(Values, 1, 1, index)
                    Dim mima As MinMax = nv.Note(index - 1)
                    mima.Max = combi.Max
                    mima.Min = combi.Min
                    nv.Note(index - 1) = mima
                Next
                ' SetSum can run after adding, because the list holds the same nv object.
                mCombinations.Add(nv)
                nv.SetSum()

            Else

                Dim u As Integer
                ' A rule may hold several formulas, and for each node the note keeps the smallest
                ' and largest result over all of them.
                For u = 0 To mCombRules.Item(i).CombinationsList.Count - 1
                    For index = 1 To Values.GetUpperBound(1)

                        Dim txt As New System.Text.StringBuilder(mCombRules.Item(i).CombinationsList.Item(u))
                        ' Replacing from the highest load-case number down keeps shorter tokens
                        ' from eating longer ones; with L1 replaced first, "L12" would become L1's
                        ' value in brackets followed by "2".
                        For j As Integer = Values.GetUpperBound(0) To 1 Step -1
                            txt = txt.Replace("L" + j.ToString, "(" + CDec(Values(j, index)).ToString + ")")
                        Next

                        MathParser.Formula = txt.ToString
                        mCounter += 1
                        If (MathParser.IsError) Then
                            ' A formula the parser rejects stops the whole construction, with the
                            ' failing formula text in the message.
                            Throw New ArgumentException((String.Format("Error : {0}", mCombRules.Item(i).CombinationsList.Item(u))))
                        End If

                        Dim value As Double = MathParser.Result
                        Dim mima As MinMax = nv.Note(index - 1)
                        ' The first formula seeds both sides and later ones only widen them.
                        ' Example: results 3, -1 and 5 give Min -1 and Max 5.
                        If (u = 0) Then
                            mima.Min = value
                            mima.Max = value
                        Else
                            If (value < nv.Note(index - 1).Min) Then
                                mima.Min = value
                            End If
                            If (value > nv.Note(index - 1).Max) Then
                                mima.Max = value
                            End If
                        End If
                        nv.Note(index - 1) = mima
                    Next
                Next
                mCombinations.Add(nv)
                nv.SetSum()
            End If
        Next

        ' Without defined groups, a single group of all rule indexes is built, so the three lists
        ' always end up with at least one entry.
        If FemBearingList.GetInstance.CombinationGroups.Count = 0 Then
            Dim l As New List(Of Integer)
            For i = 0 To mCombinations.Count - 1
                l.Add(i)
            Next

            SetExCombination(l, Values)
        Else
            For i = 0 To FemBearingList.GetInstance.CombinationGroups.Count - 1
                SetExCombination(FemBearingList.GetInstance.CombinationGroups.Item(i), Values)
            Next
        End If

    End Sub

    Private Shared mCounter As Integer = 0

    ''' <summary>
    ''' Group entries are 0-based indexes into mCombinations. For each node, the envelope keeps the
    ''' smallest Min and largest Max among the group's combinations, and an empty group appends
    ''' zero-valued entries without calling SetSum.
    ''' </summary>
    Private Sub SetExCombination(combinationGroup As List(Of Integer), ByVal Values(,) As Double)
        Dim nv As New FemNoteValues(Values.GetUpperBound(1))
        Dim mima As MinMax
        Dim exValue As New MinMax
        Dim exValuePlace As New MinMax

        If (combinationGroup.Count > 0) Then
            For index As Integer = 1 To Values.GetUpperBound(1)
                For i As Integer = 0 To combinationGroup.Count - 1
                    Dim i1 As Integer = combinationGroup(i)
                    If (i = 0) Then
                        nv.Note(index - 1) = mCombinations(i1).Note(index - 1)
                    Else
                        mima = nv.Note(index - 1)
                        If (mCombinations(i1).Note(index - 1).Min < nv.Note(index - 1).Min) Then
                            mima.Min = mCombinations(i1).Note(index - 1).Min
                        End If
                        If (mCombinations(i1).Note(index - 1).Max > nv.Note(index - 1).Max) Then
                            mima.Max = mCombinations(i1).Note(index - 1).Max

                        End If
                        nv.Note(index - 1) = mima
                    End If
                Next
            Next

            ' Seeds from node 0 and stores 0-based node positions as Doubles in a MinMax; the
            ' strict comparisons keep the first node on ties. Example: Max sides 2, 5 and 5 give
            ' Max 5 at place 1.
            exValue = nv.Note(0)
            exValuePlace.Max = 0
            exValuePlace.Min = 0
            For index As Integer = 1 To nv.Count - 1
                If (nv.Note(index).Max > exValue.Max) Then
                    exValue.Max = nv.Note(index).Max
                    exValuePlace.Max = index
                End If

                If (nv.Note(index).Min < exValue.Min) Then
                    exValue.Min = nv.Note(index).Min
                    exValuePlace.Min = index
                End If
            Next
            nv.SetSum()
        End If

        _ExList.Add(nv)
        _ExValueList.Add(exValue)
        _ExValuePlaceList.Add(exValuePlace)
    End Sub


End Class
