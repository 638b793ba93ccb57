''' <summary>
''' Stores a MinMax pair for each node in a zero-based array whose length is the constructor
''' argument, plus a cached sum of both sides. Note(index) gets or sets a whole pair, and because
''' MinMax is a structure the getter returns a copy, so callers change it and write it back;
''' Note(index, type) gets or sets one side in place. Sum is not kept current: SetSum must run after
''' the notes change, and until then Sum, Sum(type) and the default Item(type) return the earlier or
''' zero totals. ExtremValue scans every node for the smallest Min and largest Max, so it needs at
''' least one node. MinMax adds side by side, so (Min -1, Max 2) + (Min 3, Max 4) gives (Min 2, Max
''' 6), the same totals SetSum builds for those two notes.
''' </summary>
Public Class FemNoteValues
    Public Sub New(dimension As Integer)
        Array.Resize(Of MinMax)(Me.mNote, dimension)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mNote.GetUpperBound(0) + 1
        End Get
    End Property

    Private mNote() As MinMax
    Public Property Note(ByVal index As Integer) As MinMax
        Get
            Return mNote(index)
        End Get
        Set(value As MinMax)
            mNote(index) = value
        End Set
    End Property

    Public Property Note(ByVal index As Integer, ByVal minMaxType As FemCombinationValues.ValueType) As Double
        Get
            Select Case minMaxType
                Case FemCombinationValues.ValueType.Min : Return mNote(index).Min
                Case FemCombinationValues.ValueType.Max : Return mNote(index).Max
            End Select

            Return 0
        End Get
        Set(value As Double)
            Select Case minMaxType
                Case FemCombinationValues.ValueType.Min : mNote(index).Min = value
                Case FemCombinationValues.ValueType.Max : mNote(index).Max = value
            End Select
        End Set
    End Property

    Private mSum As MinMax
    Public ReadOnly Property Sum(minMaxType As FemCombinationValues.ValueType) As Double
        Get
            Select Case minMaxType
                Case FemCombinationValues.ValueType.Min : Return mSum.Min
                Case FemCombinationValues.ValueType.Max : Return mSum.Max
            End Select

            Return 0
        End Get
    End Property
    ''' <summary>The sum over the nodes of the minimum or maximum values.</summary>
    Default Public ReadOnly Property Item(minMaxType As FemCombinationValues.ValueType) As Double
        Get
            Return Sum(minMaxType)
        End Get
    End Property
    Public ReadOnly Property Sum() As MinMax
        Get
            Return mSum
        End Get

    End Property


    Public ReadOnly Property ExtremValue() As MinMax
        Get
            Dim result As MinMax

            result.Min = mNote(0).Min
            result.Max = mNote(0).Max

            For i As Integer = 0 To mNote.GetUpperBound(0)
                If (mNote(i).Max > result.Max) Then
                    result.Max = mNote(i).Max
                End If

                If (mNote(i).Min < result.Min) Then
                    result.Min = mNote(i).Min
                End If
            Next

            Return result
        End Get
    End Property

    Public Sub SetSum()
        mSum.Max = 0
        mSum.Min = 0
        For index As Integer = 0 To mNote.GetUpperBound(0)
            mSum.Max += mNote(index).Max
            mSum.Min += mNote(index).Min
        Next
    End Sub


End Class

<System.Diagnostics.DebuggerDisplay("min = {Min}; max = {Max}")>
Public Structure MinMax
    Public Min As Double
    Public Max As Double

    Public Shared Operator +(value1 As MinMax, value2 As MinMax) As MinMax
        value1.Min += value2.Min
        value1.Max += value2.Max

        Return value1
    End Operator
End Structure
