' Prints finite-element results for each bearing as up to three tables: raw values per load case,
' min/max per combination rule, and overall extremes. The constructor turns the print options into
' an ordered list of result keys ("M_m", "Vz_m", "M", "Vz"). Every table then uses that list for
' its columns, its header labels and units, and its dictionary lookups. ToDraw walks the bearings
' and calls the overload for each one, which runs the enabled tables in a fixed order. All output
' goes through the shared page frame, and each table repeats its header after a page break.
Imports System.Drawing
Imports SellaVia.FEM
Imports FentaVan.Extensions
Imports SellaVia

Public Class PagePrintingFem
    Inherits PagePrintingBase

    Private m_printOptions As FemPrintOption
    Private m_shearForces As IEnumerable(Of String)
    ''' <summary>
    ''' Obtained once per printer instance from FemBearingList.GetInstance. ToDraw iterates its
    ''' Bearing list, and the combination table reads its CombinationRules.
    ''' </summary>
    Private BearingList As FemBearingList = FemBearingList.GetInstance


    ''' <summary>
    ''' Key order sets column order: line-load keys come before point-load keys, and moments before
    ''' shear forces. With every option on, the list is M_m, Vz_m, M, Vz. If neither LineLoads nor
    ''' PointLoads is set, the list is empty, every dictionary stays empty and no table prints any
    ''' rows.
    ''' </summary>
    Sub New(printer As Print_PHYSICAL, pageFrame As PageFrame, serviceContainer As IServiceProvider, printOptions As FemPrintOption)
        MyBase.New(printer, pageFrame, serviceContainer)
        m_printOptions = printOptions

        Dim lst As New List(Of String)
        If printOptions.LineLoads Then
            If printOptions.Moments Then lst.Add("M_m")
            If printOptions.ShearForces Then lst.Add("Vz_m")
        End If
        If printOptions.PointLoads Then
            If printOptions.Moments Then lst.Add("M")
            If printOptions.ShearForces Then lst.Add("Vz")
        End If
        m_shearForces = lst
    End Sub

    Public Overrides Sub ToDraw(g As Graphics, Page As Integer)
        'Bearing-Results
        For i = 0 To BearingList.Bearing.Count - 1
            _PageFrame.OutTextRowf(g, $"{My.Resources.PagePrintingFemResult.Bearing} {i + 1}")
            ToDraw(g, Page, BearingList.Bearing.Item(i))
        Next
    End Sub


    Public Overloads Sub ToDraw(g As Graphics, Page As Integer, bearing As FemBearing)

        If m_printOptions.LoadCases Then printLoadCaseTable(g, Page, bearing)
        If m_printOptions.LoadCaseCombinations Then printCombinationValues(g, Page, bearing)
        If m_printOptions.ExtremeValues Then printExtremValues(g, Page, bearing)

    End Sub

#Region "Print-Routines - Neu und vllt final"

#Region "LC-Table"
    Private Sub printLoadCaseTable(g As Graphics, Page As Integer, bearing As FemBearing)
        With _PageFrame
            Dim shearForceList = m_shearForces.ToList
            'get LoadCases to print
            Dim loadCaseValues = GetLoadCaseDictionary(bearing)

            Dim countNodes = 0
            ' Rows are counted from the upper bound of the second dimension of the first key's
            ' array. Node n is read from column n+1, so for an upper bound of 4, nodes 1 to 4
            ' print from columns 1 to 4 and column 0 is never read.
            If (loadCaseValues.Count > 0) Then countNodes = loadCaseValues.First.Value.GetUpperBound(1)

            If (countNodes > 0) Then
                ' Splits the width into one node column plus one column per key. For example, a
                ' width of 180 with two keys gives 60, so values sit at tabs 60 and 120.
                Dim tabWidth = .ClientBound.Width / (loadCaseValues.Count + 1)
                Dim outHeader As Action(Of Graphics, Integer) =
                    Sub(graphic As Graphics, loadCase As Integer)
                        ' Starts a new page when fewer than 4 rows remain, so the title and both
                        ' header lines are not split across a page break.
                        If (.RowDistanceToPageEnd < 4) Then .NewPage()
                        .OutTextRowf(graphic, $"{My.Resources.PagePrintingFemResult.ValuesForLoadCase_TableHeader} LF{loadCase}")
                        .OutTextRowf(graphic, $"{My.Resources.PagePrintingFemResult.Node}", False)
                        For j = 0 To shearForceList.Count - 1
                            ' Only the call for the last key passes True, so the caption row and
                            ' the unit row each end after their final column.
                            .OutTextRowf(graphic, $"</TAB/{tabWidth * (j + 1)}/>{GetShearForceFormatString(m_shearForces.ElementAt(j))}", (j = shearForceList.Count - 1))
                        Next
                        For j = 0 To shearForceList.Count - 1
                            .OutTextRowf(graphic, $"</TAB/{tabWidth * (j + 1)}/>[{GetShearForceMeasurementFormatString(m_shearForces.ElementAt(j))}]", (j = shearForceList.Count - 1))
                        Next
                    End Sub

                'print table header separated by tagParam (or action)
                'print table´s content for each LoadcaseValue in an inner loop


                For k = 1 To FiniteElemente.GetInstance.maxLF
                    outHeader(g, k)

                    For loadCaseNode = 0 To countNodes - 1
                        ' When a row lands at the top of a new page, the load case header is drawn
                        ' again before the row.
                        If (.RowOfPage = 1) Then outHeader(g, k)

                        'node-units
                        .OutTextRowf(g, (loadCaseNode + 1).ToString, False)

                        For sf = 0 To shearForceList.Count - 1
                            Dim shearForce = m_shearForces(sf)
                            ' N3 formats the value with three decimals and group separators.
                            .OutTextRowf(g, $"</TAB/{tabWidth * (sf + 1)}/>{loadCaseValues(shearForce)(k, loadCaseNode + 1):N3}", (sf = shearForceList.Count - 1))
                        Next
                        'Next shearForce
                    Next
                    'Next LoadCaseNode

                    'next LoadCase
                    .OutTextRow(False)
                Next
            End If
        End With
    End Sub
#End Region


#Region "Combinations"
    Private Sub printCombinationValues(g As Graphics, Page As Integer, bearing As FemBearing)
        'get CombinationValues to print
        With _PageFrame
            Dim shearForceList = m_shearForces.ToList
            Dim combinationValues = GetCombinationDictionary(bearing)
            ' Each key takes two columns (min and max) after the node column. With two keys the
            ' width is split into 5 parts: key 0 sits at 1 and 2, key 1 at 3 and 4.
            Dim tabWidth = .ClientBound.Width / (shearForceList.Count * 2 + 1)
            Dim outCombHeader As Action(Of Graphics, String) =
                Sub(graphic As Graphics, formula As String)

                    If (.RowDistanceToPageEnd < 4) Then .NewPage()
                    .OutTextRowf(g, $"{My.Resources.PagePrintingFemResult.ValuePerNode_TableHeader} </ITA/{formula}/>:")

                    .OutTextRowf(graphic, $"{My.Resources.PagePrintingFemResult.Node}", False)
                    For j = 0 To shearForceList.Count - 1
                        .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 1)}/>{My.Resources.PagePrintingFemResult.Min} {GetShearForceFormatString(m_shearForces.ElementAt(j))}", False)
                        .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 2)}/>{My.Resources.PagePrintingFemResult.Max} {GetShearForceFormatString(m_shearForces.ElementAt(j))}", (j = shearForceList.Count - 1))
                    Next
                    For j = 0 To shearForceList.Count - 1
                        .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 1)}/>[{GetShearForceMeasurementFormatString(m_shearForces.ElementAt(j))}]", False)
                        .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 2)}/>[{GetShearForceMeasurementFormatString(m_shearForces.ElementAt(j))}]", (j = shearForceList.Count - 1))
                    Next
                End Sub

            ' Combination rules are matched by position r with each key's Combinations(r). A rule
            ' whose first key has no entries prints neither header nor rows.
            For r = 0 To BearingList.CombinationRules.Count - 1
                Dim formula As String = BearingList.CombinationRules(r).Formular
                Dim countNodes = 0
                ' The node count comes from the first key alone, and the other keys are indexed
                ' with the same node numbers.
                If (combinationValues.Count > 0) Then countNodes = combinationValues.First.Value.Combinations.Item(r).Count
                If countNodes > 0 Then

                    outCombHeader(g, formula)

                    For loadCaseNode = 0 To countNodes - 1
                        If (.RowOfPage = 1) Then outCombHeader(g, formula)

                        'node-units
                        .OutTextRowf(g, (loadCaseNode + 1).ToString, False)

                        For sf = 0 To shearForceList.Count - 1
                            Dim shearForce = m_shearForces(sf)
                            ' Here nodes are indexed from 0, unlike the load case table, which
                            ' reads from column 1.
                            Dim minMax = combinationValues(shearForce).Combinations.Item(r).Note(loadCaseNode)

                            .OutTextRowf(g, $"</TAB/{tabWidth * (sf * 2 + 1)}/>{minMax.Min:N3}", False)
                            .OutTextRowf(g, $"</TAB/{tabWidth * (sf * 2 + 2)}/>{minMax.Max:N3}", (sf = shearForceList.Count - 1))
                        Next

                    Next

                    .OutTextRow(False)
                End If
            Next
        End With
    End Sub

#End Region


#Region "Extremevalues"
    Private Sub printExtremValues(g As Graphics, Page As Integer, bearing As FemBearing)
        'get CombinationValues to print
        With _PageFrame
            Dim shearForceList = m_shearForces.ToList
            Dim combinationValues = GetCombinationDictionary(bearing)
            'get Extremes STD
            Dim countNodes = 0
            ' The node count comes from the first key's Ex collection. If it is empty, the whole
            ' extremes table is skipped.
            If (combinationValues.Count > 0) Then countNodes = combinationValues.First.Value.Ex.Count
            If (countNodes > 0) Then
                Dim tabWidth = .ClientBound.Width / (shearForceList.Count * 2 + 1)
                Dim outHeader As Action(Of Graphics) =
                    Sub(graphic As Graphics)
                        If (.RowDistanceToPageEnd < 4) Then .NewPage()
                        .OutTextRowf(g, $"</UNL/{My.Resources.PagePrintingFemResult.ExtremeValues_TableHeader}/>:")
                        .OutTextRowf(graphic, $"{My.Resources.PagePrintingFemResult.Node}", False)
                        For j = 0 To shearForceList.Count - 1
                            .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 1)}/>{My.Resources.PagePrintingFemResult.Min} {GetShearForceFormatString(m_shearForces.ElementAt(j))}", False)
                            .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 2)}/>{My.Resources.PagePrintingFemResult.Max} {GetShearForceFormatString(m_shearForces.ElementAt(j))}", (j = shearForceList.Count - 1))
                        Next
                        For j = 0 To shearForceList.Count - 1
                            .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 1)}/>[{GetShearForceMeasurementFormatString(m_shearForces.ElementAt(j))}]", False)
                            .OutTextRowf(graphic, $"</TAB/{tabWidth * (j * 2 + 2)}/>[{GetShearForceMeasurementFormatString(m_shearForces.ElementAt(j))}]", (j = shearForceList.Count - 1))
                        Next
                    End Sub

                outHeader(g)

                ' One row per node: the node number, then the min and max of each key from its Ex
                ' entry.
                For loadCaseNode = 0 To countNodes - 1

                    If (.RowOfPage = 1) Then outHeader(g)
                    'node-units
                    .OutTextRowf(g, (loadCaseNode + 1).ToString, False)

                    For sf = 0 To shearForceList.Count - 1
                        Dim shearForce = m_shearForces(sf)

                        Dim minMax = combinationValues(shearForce).Ex.Note(loadCaseNode)
                        .OutTextRowf(g, $"</TAB/{tabWidth * (sf * 2 + 1)}/>{minMax.Min:N3}", False)
                        .OutTextRowf(g, $"</TAB/{tabWidth * (sf * 2 + 2)}/>{minMax.Max:N3}", (sf = shearForceList.Count - 1))

                    Next

                Next
                .OutTextRow(False)
            End If
        End With
    End Sub
#End Region

#End Region

#Region "Helpers"
    ''' <summary>
    ''' Builds the column caption: the letter, then the second part wrapped in the BOT tag.
    ''' Line-load keys get "/m" appended, so "Vz_m" becomes V with z in the tag, followed by "/m".
    ''' The constructor only adds these four keys, so the ArgumentException branch is not reached
    ''' from this class.
    ''' </summary>
    Private Function GetShearForceFormatString(shearForce As String) As String
        Select Case shearForce
            Case "Vz"
                Return String.Format("{0}</BOT/{1}/>", "V", "z")
            Case "M"
                Return String.Format("{0}</BOT/{1}/>", "M", "")
            Case "Vz_m"
                Return String.Format("{0}</BOT/{1}/>/m", "V", "z")
            Case "M_m"
                Return String.Format("{0}</BOT/{1}/>/m", "M", "")
            Case Else
                Throw New ArgumentException
        End Select
    End Function
    ''' <summary>
    ''' Units follow the same split: point-load keys give kN or kNm, and line-load keys add "/m".
    ''' </summary>
    Private Function GetShearForceMeasurementFormatString(shearForce As String) As String
        Select Case shearForce
            Case "Vz"
                Return "kN"
            Case "M"
                Return "kNm"
            Case "Vz_m"
                Return "kN/m"
            Case "M_m"
                Return "kNm/m"
            Case Else
                Throw New ArgumentException
        End Select
    End Function
    ''' <summary>
    ''' Maps a key to the bearing's two-dimensional result array. The array is indexed as (load
    ''' case, node column) by the load case table.
    ''' </summary>
    Private Function GetLoadCaseValue(bearing As FemBearing, shearForce As String) As Double(,)
        Select Case shearForce
            Case "Vz"
                Return bearing.Vz
            Case "M"
                Return bearing.M
            Case "Vz_m"
                Return bearing.Vz_m
            Case "M_m"
                Return bearing.M_m
            Case Else
                Throw New ArgumentException
        End Select
    End Function
    ''' <summary>
    ''' Keys come from the constructor's list, which never holds a key twice, so Add cannot meet a
    ''' duplicate. Counting, column order and lookups in the tables all rely on this dictionary
    ''' holding the same keys as m_shearForces.
    ''' </summary>
    Private Function GetLoadCaseDictionary(bearing As FemBearing) As Dictionary(Of String, Double(,))
        Dim loadCaseDict As New Dictionary(Of String, Double(,))
        If Not Me.m_shearForces Is Nothing Then
            For Each shearForce In Me.m_shearForces
                loadCaseDict.Add(shearForce, GetLoadCaseValue(bearing, shearForce))
            Next
        End If
        Return loadCaseDict
    End Function
    Private Function GetCombinationDictionary(bearing As FemBearing) As Dictionary(Of String, FemCombinationValues)
        Dim combinationValuesDict As New Dictionary(Of String, FemCombinationValues)
        If Not Me.m_shearForces Is Nothing Then
            For Each shearForce In Me.m_shearForces
                ' Takes each key's combination values from the bearing's CombinationValueList. The
                ' min/max pairs behind both the combination and the extremes tables come from
                ' here.
                combinationValuesDict.Add(shearForce, bearing.CombinationValueList.Item(shearForce))
            Next
        End If
        Return combinationValuesDict
    End Function


#End Region


End Class
