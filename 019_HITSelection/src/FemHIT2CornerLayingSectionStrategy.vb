' Chooses the precast elements that line one corner laying section and places them along it. The
' elements are chosen from finite-element support reactions on two bearings, X and Y, that meet at
' the corner. FillCombiGroupMVList condenses the reactions of each combination group into shear
' and moment envelopes and signed governing values. It stores them in CombiGroupMVList and in
' _VCombi0/_MCombi0. CreateElementList then reads those results, asks the cutting strategy how the
' section length splits into standard elements, infills and air gaps, and looks up a matching
' database element for each piece.
Imports SellaVia.ExtensionMethods
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.FEM
Imports SellaVia.Measurement.Linear
Imports FentaVan.Extensions

<Serializable>
Public Class FemHIT2CornerLayingSectionStrategy
    Inherits LayingSectionStrategyBase
    ''' <summary>
    ''' Built anew on every GetElementList call; stays Nothing whenever any required element or
    ''' infill cannot be found.
    ''' </summary>
    Private m_ElementList As List(Of ISelectableHitElement)
    ''' <summary>
    ''' Bearing whose far end lies at the corner; the reaction windows are measured back from its
    ''' node-to-node length.
    ''' </summary>
    Dim _FEBearingX As FemBearing
    ''' <summary>
    ''' Bearing whose start lies at the corner; the reaction windows are measured from 0.
    ''' </summary>
    Dim _FEBearingY As FemBearing
    Dim m_Pos As HitPosition
    ''' <summary>
    ''' Shear envelope of both bearings for combination group 0, left by the last pass of the
    ''' FillCombiGroupMVList loop.
    ''' </summary>
    Dim _VCombi0 As MinMax
    ''' <summary>
    ''' Moment envelope of both bearings for combination group 0, set in the same way as _VCombi0.
    ''' </summary>
    Dim _MCombi0 As MinMax
    Dim VSignChanged As Boolean = False
    Dim MSignChanged As Boolean = False
    Dim _cuttingStrategy As HIT2CuttingOptimizationStrategy
    Dim _GeoFemSync As GeoFEMSynchronization
    ''' <summary>
    ''' Passed unchanged into every HIT2DataArguments built in CreateElementList.
    ''' </summary>
    Dim _cv As Double

    ''' <summary>
    ''' Leaves the bearings and _GeoFemSync as Nothing, so CreateElementList and
    ''' FillCombiGroupMVList need the other constructor before they can run.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
        _cuttingStrategy = New HIT2CuttingOptimizationStrategy(serviceContainer)
    End Sub


    Public Sub New(serviceContainer As IServiceProvider,
                   femBearingX As FemBearing, femBearingY As FemBearing,
                    sync As GeoFEMSynchronization,
                   cv As Double)
        ' Chains to the first constructor so the cutting strategy is always created.
        Me.New(serviceContainer)
        _FEBearingX = femBearingX
        _FEBearingY = femBearingY
        _GeoFemSync = sync
        _cv = cv
    End Sub


    Public Overrides Function GetElementList() As List(Of ISelectableHitElement)
        CreateElementList()
        Return m_ElementList
    End Function


    Protected Sub CreateElementList()
        m_ElementList = Nothing
        Dim view As IViewController = m_serviceContainer.GetService(Of IViewController)()
        m_Pos = view.Model

        ' The section height is read in millimetres and is passed both to the element lookups and
        ' to the infill lookups.
        Dim h As Double = DirectCast(m_Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry).hHIT(mm)
        Dim FeuerW As String = String.Empty
        FeuerW = m_Pos.GeneralStatements.FireProtection
        Dim Case2 As Case2SlabGeometrie = DirectCast(m_Pos.Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)

        Dim nose As NoseGeometry = DirectCast(m_Pos.Geometry.GetComponent(Of NoseGeometry), NoseGeometry)
        Dim NoseHöhe As Integer
        If Not nose Is Nothing Then
            NoseHöhe = CInt(nose.nh(cm))
        End If

        ' Must run before the argument objects below are built, because they read
        ' CombiGroupMVList(0), _MCombi0 and _VCombi0.
        FillCombiGroupMVList()


        Dim _len As Double = _GeoFemSync.Geo.length
        Dim cutElements As IList(Of ICuttingElement)
        ' Uses the same length threshold as FillCombiGroupMVList, so sections longer than 999 are
        ' cut on a 1000 grid and evaluated over the wider reaction windows. Shorter sections use a
        ' 500 grid.
        If _GeoFemSync.Geo.length > 999 Then
            cutElements = Me._cuttingStrategy.GetElementList(1000, EElementsCuttingWasteOptimization.Endless, True, False, False, False, Direction)
        Else
            cutElements = Me._cuttingStrategy.GetElementList(500, EElementsCuttingWasteOptimization.Endless, False, True, False, False, Direction)
        End If
        If Not cutElements Is Nothing Then
            Dim factor As Double = 1.0
            Dim factor2 As Double = 1.0
            Dim factor3 As Double = 1.0
            ' Index 0 is combination group 0, because the fill methods insert each group at the
            ' front while counting down.
            Dim v As Double = CombiGroupMVList(0).V
            Dim m As Double = CombiGroupMVList(0).M
            ' The 1000, 500 and 250 variants differ only in element length. Each receives the
            ' moment envelope maximum, the signed governing moment and shear, and the shear
            ' envelope minimum, with all factors set to 1.0.
            Dim args_1000 As New HIT2DataArguments(h, 1000, m_Pos.GeneralStatements.InsulatingWidth, _MCombi0.Max, 0, m, 0, v, 0, _VCombi0.Min, 0, factor, _cv, Me.BearingProperties, m_Pos.GeneralStatements.MaximumUtilization, Direction, True)
            Dim args_500 As New HIT2DataArguments(h, 500, m_Pos.GeneralStatements.InsulatingWidth, _MCombi0.Max, 0, m, 0, v, 0, _VCombi0.Min, 0, factor2, _cv, Me.BearingProperties, m_Pos.GeneralStatements.MaximumUtilization, Direction, True)
            Dim args_250 As New HIT2DataArguments(h, 250, m_Pos.GeneralStatements.InsulatingWidth, _MCombi0.Max, 0, m, 0, v, 0, _VCombi0.Min, 0, factor3, _cv, Me.BearingProperties, m_Pos.GeneralStatements.MaximumUtilization, Direction, True)
            ' Keeps elements of type DVL out of all three lookups.
            args_1000.ExcludedElementTypes.Add("DVL")
            args_500.ExcludedElementTypes.Add("DVL")
            args_250.ExcludedElementTypes.Add("DVL")
            ' Only the 1000 arguments supply the static forces exposed by the strategy.
            Me.StaticForces = args_1000.StaticForces
            Dim Db = m_serviceContainer.GetService(Of IHitDataBase)()
            Dim Element_E1000 As ISelectableHitElement = Db.GetSelectableElement(args_1000)
            Dim Element_E500 As ISelectableHitElement = Db.GetSelectableElement(args_500)
            Dim Element_E250 As ISelectableHitElement = Db.GetSelectableElement(args_250)

            Dim pos As Double = 0
            ' Goes on if at least one of the three lengths was found. A missing length only aborts
            ' the build later, if the cut plan actually uses it.
            If (Element_E1000 Is Nothing And Element_E500 Is Nothing And Element_E250 Is Nothing) = False Then
                m_ElementList = New List(Of ISelectableHitElement)
                Dim elementIndex As Integer = -1
                For i As Integer = 0 To cutElements.Count - 1
                    ' An exact type comparison, so subclasses of CutOptElement do not take this
                    ' branch, unlike the TypeOf tests for infills and air gaps.
                    If cutElements(i).GetType() Is GetType(CutOptElement) Then
                        ' Lengths are matched within 0.001 to absorb floating-point error in the
                        ' cut lengths.
                        If Math.Abs(cutElements(i).Length - 1000) < 0.001 Then
                            If Element_E1000 Is Nothing Then
                                m_ElementList = Nothing
                                Return
                            End If
                            ' Each position gets its own clone, so setting xStart/xEnd on it does
                            ' not move other positions that share the same database element.
                            m_ElementList.Add(DirectCast(Element_E1000.Clone(), ISelectableHitElement))
                        ElseIf Math.Abs(cutElements(i).Length - 500) < 0.001 Then
                            If Element_E500 Is Nothing Then
                                m_ElementList = Nothing
                                Return
                            End If
                            m_ElementList.Add(DirectCast(Element_E500.Clone(), ISelectableHitElement))
                        ElseIf Math.Abs(cutElements(i).Length - 250) < 0.001 Then
                            If Element_E250 Is Nothing Then
                                m_ElementList = Nothing
                                Return
                            End If
                            m_ElementList.Add(DirectCast(Element_E250.Clone(), ISelectableHitElement))
                        End If
                    ElseIf TypeOf (cutElements(i)) Is CutOptInfills Then
                        ' Infills are looked up one by one for the exact cut length, together with
                        ' the insulating width and height.
                        Dim arguments As New HIT2FKDataArguments(m_Pos.GeneralStatements.InsulatingWidth, h, cutElements(i).Length)
                        Dim infill As ISelectableHitElement = Db.GetSelectableElement(arguments)
                        If infill Is Nothing Then
                            m_ElementList = Nothing
                            Return
                        End If
                        m_ElementList.Add(infill)
                    ElseIf TypeOf (cutElements(i)) Is CutOptAirGab Then
                        ' An air gap only moves the running position forward. No element is added
                        ' and elementIndex is not advanced, which leaves a gap between the
                        ' neighbouring elements.
                        pos += cutElements(i).Length
                        Continue For
                    End If

                    ' Places each added element end to end, using its own Element.Length. Example:
                    ' a 1000 element, a 30 gap and a 500 element give 0–1000 and 1030–1530,
                    ' assuming those element lengths.
                    elementIndex = elementIndex + 1
                    m_ElementList(elementIndex).xStart = pos
                    pos += m_ElementList(elementIndex).Element.Length
                    m_ElementList(elementIndex).xEnd = pos
                Next
                ' Under CustomFit, an overrun of more than 1.0 past the section length is cut back
                ' on the last element only. Example: section length 1480 and pos 1530 give a last
                ' xEnd of 1480. This test reads the project setting, while the cutting strategy
                ' above is always called with Endless.
                If m_Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit AndAlso pos - _GeoFemSync.Geo.length > 1.0 Then
                    m_ElementList(elementIndex).xEnd = _GeoFemSync.Geo.length
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' The 999 threshold matches CreateElementList. Longer sections take the variant that also
    ''' evaluates a second window per bearing.
    ''' </summary>
    Public Overrides Sub FillCombiGroupMVList()
        If _GeoFemSync.Geo.length > 999 Then
            FillCombiGroupMVList_100()
        Else
            FillCombiGroupMVList_50()
        End If
        Exit Sub

    End Sub


    ''' <summary>
    ''' For each combination group, reactions are read from the last 0.5 of bearing X and the first
    ''' 0.5 of bearing Y. Summed reactions and scaled maxima are merged into envelopes.
    ''' </summary>
    Private Sub FillCombiGroupMVList_50()
        CombiGroupMVList.Clear()

        Dim Feli As FiniteElemente = FiniteElemente.GetInstance
        Dim bl As Double  'ganze Lager Länge

        ' bl is the straight distance between the first and last node of bearing X. Node numbers
        ' run from 1 to Count.
        bl = Math.Sqrt((Feli.Knoten(_FEBearingX.KnotenNr(_FEBearingX.Count)).X - Feli.Knoten(_FEBearingX.KnotenNr(1)).X) ^ 2 + (Feli.Knoten(_FEBearingX.KnotenNr(_FEBearingX.Count)).Y - Feli.Knoten(_FEBearingX.KnotenNr(1)).Y) ^ 2)

        Dim actMCombi0 As MinMax

        ' Runs from the highest group down to 0 and always at least once: with no groups, Max(1,
        ' 0) − 1 gives a single pass for group 0.
        For cCombi As Integer = Math.Max(1, FemBearingList.GetInstance.CombinationGroups.Count) - 1 To 0 Step -1

            ' The summing window starts at bl − 0.5 on bearing X, so it covers the end of that
            ' bearing at the corner.
            Dim EvalsumV As IFemSupportReactionEvaluationStategy = New FemSumPositivSumNegativPerSupportInterval(_FEBearingX, bl - 0.5, 0.51)
            Dim EvalmaxV As FemMaximumPerSupportInterval
            Dim EvalsumV_Right As FemSumPositivSumNegativPerSupportInterval
            Dim EvalmaxV_Right As FemMaximumPerSupportInterval

            Dim actVCombi0 As MinMax

            Dim maxV As Double
            Dim maxM As Double
            Dim MCombi0 As MinMax
            Dim VCombi0 As MinMax

            EvalsumV.Evaluated(_FEBearingX.CombinationValueList.Item("Vz").ExFromGroup(cCombi))
            actVCombi0 = EvalsumV.Result
            ' Dividing the window sum by 0.5 turns it into a value per unit length. Example: a sum
            ' of 10 becomes 20.
            actVCombi0.Max /= 0.5
            actVCombi0.Min /= 0.5

            ' Despite its name, actMCombi0 holds the shear envelope of bearing Y. Likewise MCombi0
            ' and VCombi0 below hold the moments of bearings X and Y.
            EvalsumV_Right = New FemSumPositivSumNegativPerSupportInterval(_FEBearingY, 0, 0.51)
            EvalsumV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("Vz").ExFromGroup(cCombi))
            actMCombi0 = EvalsumV_Right.Result
            actMCombi0.Max /= 0.5
            actMCombi0.Min /= 0.5

            EvalmaxV = New FemMaximumPerSupportInterval(_FEBearingX, bl - 0.5, 0.51)
            EvalmaxV.Evaluated(_FEBearingX.CombinationValueList.Item("Vz_m").ExFromGroup(cCombi))
            ' The Vz_m maxima, scaled by 0.75, replace the summed value only where they exceed it
            ' (Max) or fall below it (Min).
            actVCombi0.Max = Math.Max(actVCombi0.Max, EvalmaxV.Result.Max * 0.75)
            actVCombi0.Min = Math.Min(actVCombi0.Min, EvalmaxV.Result.Min * 0.75)

            EvalmaxV_Right = New FemMaximumPerSupportInterval(_FEBearingY, 0, 0.51)
            EvalmaxV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("Vz_m").ExFromGroup(cCombi))
            actMCombi0.Max = Math.Max(actMCombi0.Max, EvalmaxV_Right.Result.Max * 0.75)
            actMCombi0.Min = Math.Min(actMCombi0.Min, EvalmaxV_Right.Result.Min * 0.75)

            ' The evaluator is reused for M after its Vz result has been copied. The copy must be
            ' taken first because Evaluated replaces Result.
            EvalsumV.Evaluated(_FEBearingX.CombinationValueList.Item("M").ExFromGroup(cCombi))
            MCombi0 = EvalsumV.Result
            MCombi0.Max /= 0.5
            MCombi0.Min /= 0.5

            EvalsumV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("M").ExFromGroup(cCombi))
            VCombi0 = EvalsumV_Right.Result
            VCombi0.Max /= 0.5
            VCombi0.Min /= 0.5

            EvalmaxV.Evaluated(_FEBearingX.CombinationValueList.Item("M_m").ExFromGroup(cCombi))
            MCombi0.Max = Math.Max(MCombi0.Max, EvalmaxV.Result.Max * 0.75)
            MCombi0.Min = Math.Min(MCombi0.Min, EvalmaxV.Result.Min * 0.75)

            EvalmaxV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("M_m").ExFromGroup(cCombi))
            VCombi0.Max = Math.Max(VCombi0.Max, EvalmaxV_Right.Result.Max * 0.75)
            VCombi0.Min = Math.Min(VCombi0.Min, EvalmaxV_Right.Result.Min * 0.75)

            ' maxV keeps the sign of whichever of the four shear extremes has the largest
            ' magnitude, and an earlier one wins ties. Example: 12, −15, 8, −3 give −15.
            maxV = actVCombi0.Max
            If Math.Abs(actVCombi0.Min) > Math.Abs(maxV) Then
                maxV = actVCombi0.Min
            End If
            If Math.Abs(actMCombi0.Max) > Math.Abs(maxV) Then
                maxV = actMCombi0.Max
            End If
            If Math.Abs(actMCombi0.Min) > Math.Abs(maxV) Then
                maxV = actMCombi0.Min
            End If

            ' maxM is chosen the same way from the moment extremes of both bearings.
            maxM = MCombi0.Max
            If Math.Abs(MCombi0.Min) > Math.Abs(maxM) Then
                maxM = MCombi0.Min
            End If
            If Math.Abs(VCombi0.Max) > Math.Abs(maxM) Then
                maxM = VCombi0.Max
            End If
            If Math.Abs(VCombi0.Min) > Math.Abs(maxM) Then
                maxM = VCombi0.Min
            End If
            ' After this merge, VCombi0 is the combined moment envelope and actVCombi0 the
            ' combined shear envelope of both bearings.
            VCombi0.Max = Math.Max(MCombi0.Max, VCombi0.Max)
            VCombi0.Min = Math.Min(MCombi0.Min, VCombi0.Min)

            actVCombi0.Max = Math.Max(actVCombi0.Max, actMCombi0.Max)
            actVCombi0.Min = Math.Min(actVCombi0.Min, actMCombi0.Min)

            ' Overwritten on each pass, so they end up holding the values of group 0, the last
            ' group processed.
            _MCombi0 = VCombi0
            _VCombi0 = actVCombi0
            ' Inserting at the front puts the list in ascending group order. Example: groups 2, 1,
            ' 0 give [0, 1, 2].
            CombiGroupMVList.Insert(0, New MaV(maxM, maxV, VCombi0, actVCombi0))
        Next

    End Sub


    ''' <summary>
    ''' Works like FillCombiGroupMVList_50 but evaluates two adjacent 0.5 windows per bearing,
    ''' covering the last 1.0 of bearing X and the first 1.0 of bearing Y.
    ''' </summary>
    Private Sub FillCombiGroupMVList_100()
        CombiGroupMVList.Clear()

        Dim Feli As FiniteElemente = FiniteElemente.GetInstance
        Dim bl As Double  'ganze Lager Länge

        bl = Math.Sqrt((Feli.Knoten(_FEBearingX.KnotenNr(_FEBearingX.Count)).X - Feli.Knoten(_FEBearingX.KnotenNr(1)).X) ^ 2 + (Feli.Knoten(_FEBearingX.KnotenNr(_FEBearingX.Count)).Y - Feli.Knoten(_FEBearingX.KnotenNr(1)).Y) ^ 2)

        Dim actMCombi0 As MinMax

        For cCombi As Integer = Math.Max(1, FemBearingList.GetInstance.CombinationGroups.Count) - 1 To 0 Step -1

            ' The first window pair matches the 0.5 variant: bl − 0.5 on bearing X and 0 on
            ' bearing Y.
            Dim EvalsumV As IFemSupportReactionEvaluationStategy = New FemSumPositivSumNegativPerSupportInterval(_FEBearingX, bl - 0.5, 0.51)
            Dim EvalmaxV As FemMaximumPerSupportInterval
            Dim EvalsumV_Right As FemSumPositivSumNegativPerSupportInterval
            Dim EvalmaxV_Right As FemMaximumPerSupportInterval

            Dim actVCombi0 As MinMax

            Dim maxV As Double
            Dim maxM As Double
            Dim MCombi0 As MinMax
            Dim VCombi0 As MinMax

            EvalsumV.Evaluated(_FEBearingX.CombinationValueList.Item("Vz").ExFromGroup(cCombi))
            actVCombi0 = EvalsumV.Result
            actVCombi0.Max /= 0.5
            actVCombi0.Min /= 0.5

            EvalsumV_Right = New FemSumPositivSumNegativPerSupportInterval(_FEBearingY, 0, 0.51)
            EvalsumV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("Vz").ExFromGroup(cCombi))
            actMCombi0 = EvalsumV_Right.Result
            actMCombi0.Max /= 0.5
            actMCombi0.Min /= 0.5

            EvalmaxV = New FemMaximumPerSupportInterval(_FEBearingX, bl - 0.5, 0.51)
            EvalmaxV.Evaluated(_FEBearingX.CombinationValueList.Item("Vz_m").ExFromGroup(cCombi))
            actVCombi0.Max = Math.Max(actVCombi0.Max, EvalmaxV.Result.Max * 0.75)
            actVCombi0.Min = Math.Min(actVCombi0.Min, EvalmaxV.Result.Min * 0.75)

            EvalmaxV_Right = New FemMaximumPerSupportInterval(_FEBearingY, 0, 0.51)
            EvalmaxV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("Vz_m").ExFromGroup(cCombi))
            actMCombi0.Max = Math.Max(actMCombi0.Max, EvalmaxV_Right.Result.Max * 0.75)
            actMCombi0.Min = Math.Min(actMCombi0.Min, EvalmaxV_Right.Result.Min * 0.75)

            EvalsumV.Evaluated(_FEBearingX.CombinationValueList.Item("M").ExFromGroup(cCombi))
            MCombi0 = EvalsumV.Result
            MCombi0.Max /= 0.5
            MCombi0.Min /= 0.5

            EvalsumV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("M").ExFromGroup(cCombi))
            VCombi0 = EvalsumV_Right.Result
            VCombi0.Max /= 0.5
            VCombi0.Min /= 0.5

            EvalmaxV.Evaluated(_FEBearingX.CombinationValueList.Item("M_m").ExFromGroup(cCombi))
            MCombi0.Max = Math.Max(MCombi0.Max, EvalmaxV.Result.Max * 0.75)
            MCombi0.Min = Math.Min(MCombi0.Min, EvalmaxV.Result.Min * 0.75)

            EvalmaxV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("M_m").ExFromGroup(cCombi))
            VCombi0.Max = Math.Max(VCombi0.Max, EvalmaxV_Right.Result.Max * 0.75)
            VCombi0.Min = Math.Min(VCombi0.Min, EvalmaxV_Right.Result.Min * 0.75)


            ' The second window starts at bl − 1 on bearing X. Its results can only widen the
            ' envelopes from the first window, never narrow them.
            EvalsumV = New FemSumPositivSumNegativPerSupportInterval(_FEBearingX, bl - 1, 0.51)
            EvalsumV.Evaluated(_FEBearingX.CombinationValueList.Item("Vz").ExFromGroup(cCombi))
            ' The sum is again divided by 0.5 so both windows compare per unit length. Example:
            ' first window max 20, second sum 12 → 24, envelope max becomes 24.
            actVCombi0.Max = Math.Max(actVCombi0.Max, EvalsumV.Result.Max / 0.5)
            actVCombi0.Min = Math.Min(actVCombi0.Min, EvalsumV.Result.Min / 0.5)

            ' The second window on bearing Y starts at 0.5, next to the first window.
            EvalsumV_Right = New FemSumPositivSumNegativPerSupportInterval(_FEBearingY, 0.5, 0.51)
            EvalsumV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("Vz").ExFromGroup(cCombi))
            actMCombi0.Max = Math.Max(actMCombi0.Max, EvalsumV_Right.Result.Max / 0.5)
            actMCombi0.Min = Math.Min(actMCombi0.Min, EvalsumV_Right.Result.Min / 0.5)

            EvalmaxV = New FemMaximumPerSupportInterval(_FEBearingX, bl - 1, 0.51)
            EvalmaxV.Evaluated(_FEBearingX.CombinationValueList.Item("Vz_m").ExFromGroup(cCombi))
            actVCombi0.Max = Math.Max(actVCombi0.Max, EvalmaxV.Result.Max * 0.75)
            actVCombi0.Min = Math.Min(actVCombi0.Min, EvalmaxV.Result.Min * 0.75)

            EvalmaxV_Right = New FemMaximumPerSupportInterval(_FEBearingY, 0.5, 0.51)
            EvalmaxV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("Vz_m").ExFromGroup(cCombi))
            actMCombi0.Max = Math.Max(actMCombi0.Max, EvalmaxV_Right.Result.Max * 0.75)
            actMCombi0.Min = Math.Min(actMCombi0.Min, EvalmaxV_Right.Result.Min * 0.75)

            ' Reuses the new X-window evaluator for M. Its Vz result was already merged above, so
            ' replacing it here loses nothing.
            EvalsumV.Evaluated(_FEBearingX.CombinationValueList.Item("M").ExFromGroup(cCombi))
            MCombi0.Max = Math.Max(MCombi0.Max, EvalsumV.Result.Max / 0.5)
            MCombi0.Min = Math.Min(MCombi0.Min, EvalsumV.Result.Min / 0.5)

            EvalsumV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("M").ExFromGroup(cCombi))
            VCombi0.Max = Math.Max(VCombi0.Max, EvalsumV_Right.Result.Max / 0.5)
            VCombi0.Min = Math.Min(VCombi0.Min, EvalsumV_Right.Result.Min / 0.5)

            EvalmaxV.Evaluated(_FEBearingX.CombinationValueList.Item("M_m").ExFromGroup(cCombi))
            MCombi0.Max = Math.Max(MCombi0.Max, EvalmaxV.Result.Max * 0.75)
            MCombi0.Min = Math.Min(MCombi0.Min, EvalmaxV.Result.Min * 0.75)

            EvalmaxV_Right.Evaluated(_FEBearingY.CombinationValueList.Item("M_m").ExFromGroup(cCombi))
            VCombi0.Max = Math.Max(VCombi0.Max, EvalmaxV_Right.Result.Max * 0.75)
            VCombi0.Min = Math.Min(VCombi0.Min, EvalmaxV_Right.Result.Min * 0.75)

            ' The signed governing shear and moment are picked from the widened envelopes with the
            ' same largest-magnitude rule as the 0.5 variant.
            maxV = actVCombi0.Max
            If Math.Abs(actVCombi0.Min) > Math.Abs(maxV) Then
                maxV = actVCombi0.Min
            End If
            If Math.Abs(actMCombi0.Max) > Math.Abs(maxV) Then
                maxV = actMCombi0.Max
            End If
            If Math.Abs(actMCombi0.Min) > Math.Abs(maxV) Then
                maxV = actMCombi0.Min
            End If

            maxM = MCombi0.Max
            If Math.Abs(MCombi0.Min) > Math.Abs(maxM) Then
                maxM = MCombi0.Min
            End If
            If Math.Abs(VCombi0.Max) > Math.Abs(maxM) Then
                maxM = VCombi0.Max
            End If
            If Math.Abs(VCombi0.Min) > Math.Abs(maxM) Then
                maxM = VCombi0.Min
            End If

            VCombi0.Max = Math.Max(MCombi0.Max, VCombi0.Max)
            VCombi0.Min = Math.Min(MCombi0.Min, VCombi0.Min)

            actVCombi0.Max = Math.Max(actVCombi0.Max, actMCombi0.Max)
            actVCombi0.Min = Math.Min(actVCombi0.Min, actMCombi0.Min)

            _MCombi0 = VCombi0
            _VCombi0 = actVCombi0
            ' Same front insertion as the 0.5 variant, so CombiGroupMVList(0) again belongs to
            ' combination group 0.
            CombiGroupMVList.Insert(0, New MaV(maxM, maxV, VCombi0, actVCombi0))

        Next

    End Sub
End Class
