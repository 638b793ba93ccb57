''' -------------------------------------
''' BearingResult Class
''' an instance for access on results.
''' -------------------------------------
Public Class FemBearingValue
    ' Singleton 
    Private Shared locFemBearingValue As FemBearingValue
    ''' <summary>
    ''' Guards only the lazy creation in GetInstance; Init and the value calls on the shared
    ''' instance take no lock.
    ''' </summary>
    Private Shared locMutex As New System.Threading.Mutex

    Public ReadOnly Property BearingNr() As Int32
        Get
            Return _BearingNr
        End Get
    End Property
    Private _BearingNr As Int32 = 0

    Public ReadOnly Property CaseNr() As Int32
        Get
            Return _CaseNr
        End Get
    End Property
    Private _CaseNr As Int32 = 0

    Public ReadOnly Property Selection() As SelectionType
        Get
            Return _Selection
        End Get
    End Property
    ''' <summary>
    ''' These defaults (Extreme, Vz, LineLoad, Max) only last until the first Init that passes the
    ''' bearing check, which overwrites all four.
    ''' </summary>
    Private _Selection As SelectionType = FemBearingValue.SelectionType.Extreme

    '-----------------------------------------------
    ' FemBearingValue.ReactionType
    ' Werttype der zurückzugebenden Werte
    ' Wertart:  Vektorwerte(X und Y) und Hauptwerte);
    '-----------------------------------------------
    Public ReadOnly Property Reaction() As ReactionType
        Get
            Return _Reaction
        End Get
    End Property
    Private _Reaction As ReactionType = FemBearingValue.ReactionType.Vz

    Public ReadOnly Property Representation() As RepresentationType
        Get
            Return _Representation
        End Get

    End Property
    Private _Representation As RepresentationType = FemBearingValue.RepresentationType.LineLoad

    Public ReadOnly Property ExtremeValue() As FemCombinationValues.ValueType
        Get
            Return _ExtremeValue
        End Get
    End Property
    Private _ExtremeValue As FemCombinationValues.ValueType = FemCombinationValues.ValueType.Max


    '-----------------------------------------------
    ' FemBearingValue.SelectionType
    ' Auswahlart bei den Knotenwerten
    ' (verschiedene Lastfälle, Kombinationen oder Hüllknotenwerte)
    '-----------------------------------------------
    Public Enum SelectionType
        ''' <summary>
        ''' LoadCase, MinMaxCombination and Envelop reuse the numbers 0, 1 and 2, so a Select Case
        ''' on SelectionType.LoadCases also matches a value passed as LoadCase.
        ''' </summary>
        LoadCases = 0
        Combinations = 1
        Extreme = 2
        ' The same selections as 010 names them.
        LoadCase = LoadCases
        MinMaxCombination = Combinations
        Envelop = Extreme
    End Enum

    '-----------------------------------------------
    ' FemBearingValue.ReactionType
    ' Werttype der zurückzugebenden Werte
    ' Wertart:  Vektorwerte (X und Y) und Hauptwerte);
    '-----------------------------------------------
    Public Enum ReactionType
        ''' <summary>
        ''' Init fills this by parsing the reaction key with any "_m" suffix cut off, so these
        ''' member names must match key prefixes such as Vz or Mx.
        ''' </summary>
        Vz = 0
        M = 1
        Mx = 2
        My = 3
    End Enum

    '-----------------------------------------------------------
    ' FemBearingValue.RepresentationType
    ' Wertart:  Knotenlast ;
    '           Linienlast
    '-----------------------------------------------------------
    Public Enum RepresentationType
        ''' <summary>
        ''' Init sets NoteLoad when the reaction key contains no "_m" and LineLoad when it does.
        ''' </summary>
        NoteLoad = 0
        LineLoad = 1
    End Enum

    ''' <summary>
    ''' Passed to the GetMinMaxValue delegate to choose whether its scan keeps the smaller or the
    ''' larger node value.
    ''' </summary>
    Private Enum MinMaxType
        Min = 0
        Max = 1
    End Enum

    

    ' Aktuelle Lagerdaten
    Dim FEM As FiniteElemente = FiniteElemente.GetInstance()
    ''' <summary>
    ''' FEM and BearingList are fetched once, when the single instance is built; node coordinates
    ''' come from FEM.Knoten and bearings from BearingList.Bearing.
    ''' </summary>
    Dim BearingList As FemBearingList = FemBearingList.GetInstance()
    ''' <summary>
    ''' Set by Init. Every value method dereferences it and reads its node list, so they must only
    ''' run through the delegates that Init assigns.
    ''' </summary>
    Dim CurrentBearing As FemBearing = Nothing

    ''' <summary>
    ''' Init sets CombinationValues for the Combinations and Extreme selections and
    ''' CurrentCombination only for Combinations; a LoadCases Init leaves both as they were.
    ''' </summary>
    Dim CurrentCombination As FemNoteValues = Nothing
    Dim CombinationValues As FemCombinationValues = Nothing


    ''' <summary>
    ''' Init points these three at the LoadCase, Combinations or Extreme variants, so Value,
    ''' NoteValue and the min/max step in Init dispatch on the selection without branching.
    ''' </summary>
    Private Delegate Function GetValueHandler(ByVal x As Double) As Double
    Private Delegate Function GetNoteValueHandler(ByVal note As Int32) As Double
    Private Delegate Function GetMinMaxValueHandler(ByVal m As MinMaxType) As Double

    Private GetValue As GetValueHandler = Nothing
    Private GetNoteValue As GetNoteValueHandler = Nothing
    Private GetMinMaxValue As GetMinMaxValueHandler = Nothing

    ''' <summary>
    ''' Filled at the end of Init through GetMinMaxValue and not recomputed afterwards.
    ''' </summary>
    Private _MaxValue As Double = (0)
    Private _MinValue As Double = (0)

    ''' <summary>
    ''' x is the straight-line distance from the bearing's first node, and each segment i..i+1 is
    ''' bounded by its two nodes' distances from that node. Example: for nodes at (0,0), (2,0) and
    ''' (5,0), x = 3 skips segment 1 (0..2) and matches segment 2 (2..5), so the load-case values of
    ''' nodes 2 and 3 go to HelpFunction.Interpolation.
    ''' </summary>
    Private Function ValueLoadCase(ByVal x As Double) As Double
        Dim dx As Double = (0)
        Dim dy As Double = (0)
        Dim xs As Double = FEM.Knoten(CurrentBearing.KnotenNr(1)).X
        Dim ys As Double = FEM.Knoten(CurrentBearing.KnotenNr(1)).Y

        ' Segments are tested in node order and the first match returns, so an x equal to a shared
        ' node distance uses the earlier segment.
        For i As Int32 = 1 To (CurrentBearing.Count - 1)
            dx = System.Math.Sqrt((FEM.Knoten(CurrentBearing.KnotenNr(i)).X - xs) ^ 2 + (FEM.Knoten(CurrentBearing.KnotenNr(i)).Y - ys) ^ 2)
            dy = System.Math.Sqrt((FEM.Knoten(CurrentBearing.KnotenNr(i + 1)).X - xs) ^ 2 + (FEM.Knoten(CurrentBearing.KnotenNr(i + 1)).Y - ys) ^ 2)
            If ((x >= dx) And (x <= dy)) Then
                Return HelpFunction.Interpolation(dx, LoadCaseValues(_CaseNr, i), dy, LoadCaseValues(_CaseNr, i + 1), x)
            End If
        Next

        ' After the loop, dx and dy still hold the last segment's distances, so an x up to 0.00001
        ' past the end is still interpolated on that segment; any other x outside the bearing
        ' gives -1.
        If (System.Math.Abs(x - dy) < 0.00001) Then
            Return HelpFunction.Interpolation(dx, LoadCaseValues(_CaseNr, CurrentBearing.Count - 1), dy, LoadCaseValues(_CaseNr, CurrentBearing.Count), x)
        Else
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Node numbers are 1-based here, matching the second index of LoadCaseValues. Numbers outside
    ''' 1..Count give 0 instead of an error.
    ''' </summary>
    Private Function NoteValueLoadCase(ByVal note As Int32) As Double
        If (note > CurrentBearing.Count Or note < 1) Then Return 0
        Return LoadCaseValues(_CaseNr, note)
    End Function
    ''' <summary>
    ''' Seeds the result with node 1 and scans nodes 2..Count in the row for _CaseNr. Example: node
    ''' values 4, -1 and 6 give -1 for Min and 6 for Max.
    ''' </summary>
    Private Function MinMaxValueLoadCase(ByVal m As MinMaxType) As Double
        Dim result As Double = LoadCaseValues(_CaseNr, 1)

        Select Case (m)
            Case (MinMaxType.Min)
                For i As Int32 = 2 To CurrentBearing.Count
                    If (LoadCaseValues(_CaseNr, i) < result) Then
                        result = LoadCaseValues(_CaseNr, i)
                    End If
                Next
            Case (MinMaxType.Max)
                For i As Int32 = 2 To CurrentBearing.Count
                    If (LoadCaseValues(_CaseNr, i) > result) Then
                        result = LoadCaseValues(_CaseNr, i)
                    End If
                Next
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Uses the same segment search as ValueLoadCase, but FemNoteValues is 0-based, so node i reads
    ''' Note(i - 1) of the combination chosen in Init, on the side named by _ExtremeValue.
    ''' </summary>
    Private Function ValueCombinations(ByVal x As Double) As Double
        Dim dx As Double = (0)
        Dim dy As Double = (0)
        Dim xs As Double = FEM.Knoten(CurrentBearing.KnotenNr(1)).X
        Dim ys As Double = FEM.Knoten(CurrentBearing.KnotenNr(1)).Y

        For i As Int32 = 1 To (CurrentBearing.Count - 1)
            dx = System.Math.Sqrt((FEM.Knoten(CurrentBearing.KnotenNr(i)).X - xs) ^ 2 + (FEM.Knoten(CurrentBearing.KnotenNr(i)).Y - ys) ^ 2)
            dy = System.Math.Sqrt((FEM.Knoten(CurrentBearing.KnotenNr(i + 1)).X - xs) ^ 2 + (FEM.Knoten(CurrentBearing.KnotenNr(i + 1)).Y - ys) ^ 2)
            If ((x >= dx) And (x <= dy)) Then
                Return HelpFunction.Interpolation(dx, CurrentCombination.Note(i - 1, _ExtremeValue), dy, CurrentCombination.Note(i, _ExtremeValue), x)
            End If
        Next

        If (System.Math.Abs(x - dy) < 0.00001) Then
            Return HelpFunction.Interpolation(dx, CurrentCombination.Note(CurrentBearing.Count - 2, _ExtremeValue), dy, CurrentCombination.Note(CurrentBearing.Count - 1, _ExtremeValue), x)
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Maps the 1-based node number to the 0-based note index; numbers outside 1..Count give 0.
    ''' </summary>
    Private Function NoteValueCombinations(ByVal note As Int32) As Double
        If (note > CurrentBearing.Count Or note < 1) Then Return 0
        Return CurrentCombination.Note(note - 1, _ExtremeValue)
    End Function
    ''' <summary>
    ''' Scans notes 0..Count-1 of the current combination on the _ExtremeValue side, so it relies on
    ''' that combination holding at least CurrentBearing.Count notes.
    ''' </summary>
    Private Function MinMaxValueCombinations(ByVal m As MinMaxType) As Double
        Dim result As Double = CurrentCombination.Note(0, _ExtremeValue)

        Select Case (m)
            Case (MinMaxType.Min)
                For i As Int32 = 1 To CurrentBearing.Count - 1
                    If (CurrentCombination.Note(i, _ExtremeValue) < result) Then
                        result = CurrentCombination.Note(i, _ExtremeValue)
                    End If
                Next
            Case (MinMaxType.Max)
                For i As Int32 = 1 To CurrentBearing.Count - 1
                    If (CurrentCombination.Note(i, _ExtremeValue) > result) Then
                        result = CurrentCombination.Note(i, _ExtremeValue)
                    End If
                Next
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Interpolates the envelope of the first combination group (CombinationValues.Ex), using its
    ''' Max or Min per node according to _ExtremeValue. The segment search and the -1 result work as
    ''' in ValueLoadCase.
    ''' </summary>
    Private Function ValueExtreme(ByVal x As Double) As Double
        Dim dx As Double = (0)
        Dim dy As Double = (0)
        Dim xs As Double = FEM.Knoten(CurrentBearing.KnotenNr(1)).X
        Dim ys As Double = FEM.Knoten(CurrentBearing.KnotenNr(1)).Y

        For i As Int32 = 1 To (CurrentBearing.Count - 1)
            dx = System.Math.Sqrt((FEM.Knoten(CurrentBearing.KnotenNr(i)).X - xs) ^ 2 + (FEM.Knoten(CurrentBearing.KnotenNr(i)).Y - ys) ^ 2)
            dy = System.Math.Sqrt((FEM.Knoten(CurrentBearing.KnotenNr(i + 1)).X - xs) ^ 2 + (FEM.Knoten(CurrentBearing.KnotenNr(i + 1)).Y - ys) ^ 2)
            If ((x >= dx) And (x <= dy)) Then
                If (_ExtremeValue = FemCombinationValues.ValueType.Max) Then
                    Return HelpFunction.Interpolation(dx, CombinationValues.Ex.Note(i - 1).Max, dy, CombinationValues.Ex.Note(i).Max, x)
                Else
                    Return HelpFunction.Interpolation(dx, CombinationValues.Ex.Note(i - 1).Min, dy, CombinationValues.Ex.Note(i).Min, x)
                End If

            End If
        Next

        If (System.Math.Abs(x - dy) < 0.00001) Then
            If (_ExtremeValue = FemCombinationValues.ValueType.Max) Then
                Return HelpFunction.Interpolation(dx, CombinationValues.Ex.Note(CurrentBearing.Count - 2).Max, dy, CombinationValues.Ex.Note(CurrentBearing.Count - 1).Max, x)
            Else
                Return HelpFunction.Interpolation(dx, CombinationValues.Ex.Note(CurrentBearing.Count - 2).Min, dy, CombinationValues.Ex.Note(CurrentBearing.Count - 1).Min, x)
            End If
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Takes a 1-based node number and reads the 0-based Ex index; numbers outside 1..Count give 0.
    ''' </summary>
    Private Function NoteValueExtreme(ByVal note As Int32) As Double
        If (note > CurrentBearing.Count Or note < 1) Then Return 0
        If (_ExtremeValue = FemCombinationValues.ValueType.Max) Then
            Return CombinationValues.Ex.Note(note - 1).Max
        Else
            Return CombinationValues.Ex.Note(note - 1).Min
        End If
    End Function
    ''' <summary>
    ''' _ExtremeValue picks which side of the envelope is scanned, and m picks whether the smallest
    ''' or the largest of that side is kept. Example: Ex Max sides 3, 7 and -2 give 7 for
    ''' MinMaxType.Max and -2 for MinMaxType.Min.
    ''' </summary>
    Private Function MinMaxValueExtreme(ByVal m As MinMaxType) As Double
        Dim result As Double

        If (_ExtremeValue = FemCombinationValues.ValueType.Max) Then
            result = CombinationValues.Ex.Note(0).Max
        Else
            result = CombinationValues.Ex.Note(0).Min
        End If


        Select Case (m)
            Case (MinMaxType.Min)
                If (_ExtremeValue = FemCombinationValues.ValueType.Max) Then
                    For i As Int32 = 1 To CurrentBearing.Count - 1
                        If (CombinationValues.Ex.Note(i).Max < result) Then
                            result = CombinationValues.Ex.Note(i).Max
                        End If
                    Next
                Else
                    For i As Int32 = 1 To CurrentBearing.Count - 1
                        If (CombinationValues.Ex.Note(i).Min < result) Then
                            result = CombinationValues.Ex.Note(i).Min
                        End If
                    Next
                End If

            Case (MinMaxType.Max)
                If (_ExtremeValue = FemCombinationValues.ValueType.Max) Then
                    For i As Int32 = 1 To CurrentBearing.Count - 1
                        If (CombinationValues.Ex.Note(i).Max > result) Then
                            result = CombinationValues.Ex.Note(i).Max
                        End If
                    Next
                Else
                    For i As Int32 = 1 To CurrentBearing.Count - 1
                        If (CombinationValues.Ex.Note(i).Min > result) Then
                            result = CombinationValues.Ex.Note(i).Min
                        End If
                    Next
                End If

        End Select

        Return result
    End Function
    ''' <summary>
    ''' Protected, so code outside derived classes must go through GetInstance.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Creates the single instance on the first call while holding locMutex. Every caller gets the
    ''' same object, so an Init by one caller changes what all the others read.
    ''' </summary>
    Public Shared Function GetInstance() As FemBearingValue
        locMutex.WaitOne()

        Try
            If (locFemBearingValue Is Nothing) Then
                locFemBearingValue = New FemBearingValue()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try

        Return locFemBearingValue
    End Function
    ''' <summary>
    ''' Returns -1 when no delegate is set, which is also what the variants return for an x outside
    ''' the bearing.
    ''' </summary>
    Public Function Value(ByVal x As Double) As Double
        If (Not GetValue Is Nothing) Then
            Return GetValue.Invoke(x)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when no delegate is set, the same result as an out-of-range node number.
    ''' </summary>
    Public Function NoteValue(ByVal note As Int32) As Double
        If (Not GetNoteValue Is Nothing) Then
            Return GetNoteValue.Invoke(note)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Reports the value cached by the last Init that reached the min/max step; an Init that fails
    ''' the bearing check does not reset it.
    ''' </summary>
    Public Function MaxValue() As Double
        Return _MaxValue
    End Function
    Public Function MinValue() As Double
        Return _MinValue
    End Function

    ''' <summary>
    ''' reaction is a key such as "Mx" or "Mx_m". When bearingNr is no index of BearingList.Bearing,
    ''' only _BearingNr, CurrentBearing and the value delegates change before it returns.
    ''' </summary>
    Public Sub Init(ByVal bearingNr As Int32, ByVal reaction As String, ByVal selection As SelectionType, caseNr As Int32, ByVal exType As FemCombinationValues.ValueType)
        _BearingNr = bearingNr
        ' Valid bearing numbers are 0-based indexes into BearingList.Bearing.
        If (bearingNr >= 0 And bearingNr < BearingList.Bearing.Count) Then
            CurrentBearing = BearingList.Bearing(_BearingNr)
        Else
            CurrentBearing = Nothing
            GetValue = Nothing
            GetNoteValue = Nothing
            GetMinMaxValue = Nothing
            Exit Sub
        End If

        ' r starts as the trimmed key, but the suffix test and the cut use the untrimmed key.
        ' Example: "Mx_m" gives LineLoad with r = "Mx", and "Vz" gives NoteLoad with r = "Vz".
        Dim r As String = reaction.Trim()
        If (reaction.IndexOf("_m") < 0) Then
            _Representation = RepresentationType.NoteLoad
        Else
            _Representation = RepresentationType.LineLoad
            r = reaction.Substring(0, reaction.IndexOf("_"c))
        End If

        _Reaction = HelpFunction.ParseEnum(Of ReactionType)(r)

        _Selection = selection
        _CaseNr = caseNr

        _ExtremeValue = exType

        ' Welche Art von Knotenwert geholt werden muß
        Select Case _Selection
            Case FemBearingValue.SelectionType.LoadCases
                GetValue = AddressOf ValueLoadCase
                GetNoteValue = AddressOf NoteValueLoadCase
                GetMinMaxValue = AddressOf MinMaxValueLoadCase

                ' Matches the full key, suffix included, to pick the matrix; a key not listed here
                ' leaves LoadCaseValues as the previous Init set it.
                Select Case (reaction)
                    Case "Vz" : LoadCaseValues = CurrentBearing.Vz
                    Case "Mx" : LoadCaseValues = CurrentBearing.MX
                    Case "My" : LoadCaseValues = CurrentBearing.MY
                    Case "M" : LoadCaseValues = CurrentBearing.M
                    Case "Vz_m" : LoadCaseValues = CurrentBearing.Vz_m
                    Case "Mx_m" : LoadCaseValues = CurrentBearing.MX_m
                    Case "My_m" : LoadCaseValues = CurrentBearing.MY_m
                    Case "M_m" : LoadCaseValues = CurrentBearing.M_m
                End Select
            Case FemBearingValue.SelectionType.Combinations
                GetValue = AddressOf ValueCombinations
                GetNoteValue = AddressOf NoteValueCombinations
                GetMinMaxValue = AddressOf MinMaxValueCombinations

                ' The list is looked up by the full reaction key. _CaseNr is then a 0-based index
                ' into Combinations, which holds one entry per combination rule in rule order.
                CombinationValues = CurrentBearing.CombinationValueList(reaction)
                CurrentCombination = CombinationValues.Combinations(_CaseNr)
            Case FemBearingValue.SelectionType.Extreme
                GetValue = AddressOf ValueExtreme
                GetNoteValue = AddressOf NoteValueExtreme
                GetMinMaxValue = AddressOf MinMaxValueExtreme

                ' Extreme needs no case number, because its methods read only Ex, the first
                ' group's envelope.
                CombinationValues = CurrentBearing.CombinationValueList(reaction)
        End Select

        ' Runs after the delegates are set, so the cached extremes match the new selection; a
        ' selection outside the three cases keeps the delegates from before.
        If (Not GetMinMaxValue Is Nothing) Then
            _MinValue = GetMinMaxValue.Invoke(MinMaxType.Min)
            _MaxValue = GetMinMaxValue.Invoke(MinMaxType.Max)
        End If
    End Sub

    ''' <summary>
    ''' Rows are load cases and columns are 1-based node numbers, as the LoadCase methods read them.
    ''' </summary>
    Dim LoadCaseValues(,) As Double = Nothing

End Class
