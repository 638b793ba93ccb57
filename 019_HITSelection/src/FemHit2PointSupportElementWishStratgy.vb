' Chooses the run of HIT2 bearing elements for one FEM point support. Support reactions per
' combination group become moment and shear ranges per 1000 length units. A cutting optimiser
' splits the support length into pieces, and the element database supplies one element per piece,
' positioned end to end. FemHit2PointSupportStratgy calls FillCombiGroupMVList before cutting and
' lookup, because the lookups use the group-0 ranges it leaves in _VCombi0 and _MCombi0. The
' derived wish strategy runs the same build, then narrows each element to alternatives whose Type
' matches caller-supplied regex patterns.
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.FEM
Imports SellaVia.Common
Imports System.IO.Packaging
Imports HIT.Contract.Sc
Imports System.Windows
Imports FentaVan.Extensions
Imports HIT.Contract.Facades
Imports System.Text.RegularExpressions

''' <summary>
''' Narrows the base selection to wished HIT2 types: the constructor stores the regex patterns in
''' the base field, so they also travel in every database query, and the override then filters the
''' list that query produced.
''' </summary>
<Serializable()> _
Public Class FemHit2PointSupportElementWishStratgy
    Inherits FemHit2PointSupportStratgy
    Private _wishElementHIT1Type As String
    ''' <summary>
    ''' wishElementHIT2Typs are regular-expression patterns tested against each alternative's Type,
    ''' and their order sets priority.
    ''' </summary>
    Sub New(ByVal serviceContainer As System.IServiceProvider, ByVal femBearing As SellaVia.FEM.FemBearing, ByVal sync As GeoFEMSynchronization, ByVal wishElementHIT2Typs As List(Of String), ByVal wishElementHIT1Type As String)
        MyBase.New(serviceContainer, femBearing, sync)
        _wishElementHIT2Typs = wishElementHIT2Typs
        _wishElementHIT1Type = wishElementHIT1Type
        ' The sort order starts as None and is copied onto every element each time the list is
        ' built.
        SpecialSortOrder = ESpecialSortOrder.None
    End Sub

    ''' <summary>
    ''' Runs the base build, then sets each element's Element to the first alternative matching the
    ''' earliest pattern that has any match, so pattern order outranks the order of the
    ''' alternatives. Elements with no match are dropped; if every element is dropped the result is
    ''' an empty list rather than Nothing.
    ''' </summary>
    Protected Overrides Sub CreateElementList()
        MyBase.CreateElementList()

        If Not _ElementList Is Nothing Then
            ' The pass runs only when at least one element is of the generic selectable type;
            ' otherwise the base list is returned unchanged.
            If _ElementList.OfType(Of ISelectableHitElement(Of IHit2Element)).Any Then
                For Each e In _ElementList
                    CType(e, ISelectableHitElement(Of IHit2Element)).SpecialSortOrder = _SpecialSortOrder
                    Dim ref As IHit2Element = Nothing
                    For Each t In _wishElementHIT2Typs
                        Dim tt = t
                        ' Example: with patterns "A.*" then "B.*" and alternatives of Type B1 then
                        ' A2, "A.*" is tried first and picks A2 even though B1 comes earlier in
                        ' the list.
                        ref = CType(e, ISelectableHitElement(Of IHit2Element)).ElementList.Where(Function(n) Regex.Match(n.Type, tt).Success).FirstOrDefault
                        If Not ref Is Nothing Then
                            CType(e, ISelectableHitElement(Of IHit2Element)).Element = ref
                            Exit For
                        End If
                    Next
                    ' Clearing Element when no pattern matched lets the filter below remove this
                    ' entry.
                    If ref Is Nothing Then CType(e, ISelectableHitElement(Of IHit2Element)).Element = Nothing
                Next

                _ElementList = _ElementList.Where(Function(n) Not n.Element Is Nothing).ToList
                For Each e In _ElementList
                    ' Alternatives are rebuilt in pattern order. An alternative matching several
                    ' patterns is added once, for the first of them.
                    Dim newElementList As New List(Of IHit2Element)
                    For Each t In _wishElementHIT2Typs
                        Dim tt = t
                        newElementList.AddRange(CType(e, ISelectableHitElement(Of IHit2Element)).ElementList.Where(Function(n) Regex.Match(n.Type, tt).Success AndAlso Not newElementList.Contains(n)).ToList())
                    Next
                    ' The list is refilled in place only after the new list is complete, because
                    ' the matching above reads the same ElementList that is cleared here.
                    CType(e, ISelectableHitElement(Of IHit2Element)).ElementList.Clear()
                    CType(e, ISelectableHitElement(Of IHit2Element)).ElementList.AddRange(newElementList)

                Next

                ' Any element left without alternatives discards the whole result, so callers get
                ' Nothing instead of a partly usable run.
                If _ElementList.Where(Function(n) n.ElementList.Count = 0).Any Then
                    _ElementList = Nothing
                End If

            End If
        End If
    End Sub


    Private _SpecialSortOrder As ESpecialSortOrder
    Public Property SpecialSortOrder As ESpecialSortOrder
        Get
            Return _SpecialSortOrder
        End Get
        Set(value As ESpecialSortOrder)
            _SpecialSortOrder = value
        End Set
    End Property

End Class

''' <summary>
''' Builds _ElementList from the cut list and database lookups, leaving it Nothing whenever any
''' required piece cannot be served.
''' </summary>
Public Class FemHit2PointSupportStratgy
    Inherits FemPointSupportStratgy
    ''' <summary>
    ''' Splits the support length into pieces of allowed element lengths, infills, air gaps and HT
    ''' positions; its HTElements and Geo are set before each call.
    ''' </summary>
    Private _cuttingStrategy As HIT2CuttingOptimizationStrategy
    ''' <summary>
    ''' Shear and moment ranges per 1000 length units for the group last processed by
    ''' FillCombiGroupMVList; since it runs groups from last to first, they hold group 0 afterwards.
    ''' </summary>
    Protected _VCombi0 As MinMax
    Protected _MCombi0 As MinMax
    Private IsMomentNull As Boolean = False
    ''' <summary>
    ''' Regex patterns passed into each HIT2DataArguments; Nothing in this class unless a derived
    ''' constructor sets them.
    ''' </summary>
    Protected _wishElementHIT2Typs As List(Of String) = Nothing

    Sub New(ByVal serviceContainer As System.IServiceProvider, ByVal femBearing As SellaVia.FEM.FemBearing, ByVal sync As GeoFEMSynchronization)
        MyBase.New(serviceContainer, femBearing, sync)
        _cuttingStrategy = New HIT2CuttingOptimizationStrategy(serviceContainer)
    End Sub

    Private _HTElements As List(Of ISelectableHitElement)
    ''' <summary>
    ''' Alle verfügbaren HT-Träger welche vom User in der Verlegung selektiert wurden.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HTElements As List(Of ISelectableHitElement)
        Get
            Return _HTElements
        End Get
        Set(value As List(Of ISelectableHitElement))
            _HTElements = value
        End Set
    End Property

    Private _HTElementsWithinCurrentLayingSection As List(Of ISelectableHitElement)
    ''' <summary>
    ''' Sammlung vom System gewählter HT-Träger welche im aktellen Verlegeabschnitt liegen.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HTElementsWithinCurrentLayingSection As List(Of ISelectableHitElement)
        Get
            Return _HTElementsWithinCurrentLayingSection
        End Get
        Set(value As List(Of ISelectableHitElement))
            _HTElementsWithinCurrentLayingSection = value
        End Set
    End Property

    Protected Overrides Sub CreateElementList()
        ' Reset first so every early exit in CreateElementListHIT2 leaves Nothing, meaning no
        ' valid selection.
        _ElementList = Nothing
        CreateElementListHIT2()

    End Sub

    Private Sub CreateElementListHIT2()

        Dim view = m_serviceContainer.GetService(Of IViewController)()
        Dim geoHIT As Double
        Dim hitType2 As String
        Dim nh As Integer

        _Pos = DirectCast(view.Model, HitPosition)
        ' The HIT height in mm goes into every database query below.
        geoHIT = CType(_Pos.Geometry.GetComponentObject(Of hHitGeometry)(), hHitGeometry).hHIT(SellaVia.Measurement.Linear.mm)
        hitType2 = String.Empty
        Select Case _Pos.GeneralStatements.FireProtection
            Case EFireProtection.pMin30
                hitType2 = "1"
            Case EFireProtection.pMin60
                hitType2 = "2"
            Case EFireProtection.pMin90
                hitType2 = "3"
            Case EFireProtection.pMin120, EFireProtection.pMin150
                hitType2 = ""
        End Select
        Dim geoC2 As Case2SlabGeometrie = _Pos.Geometry.GetComponentObject(Of Case2SlabGeometrie)()
        Dim geoNose As NoseGeometry = _Pos.Geometry.GetComponentObject(Of NoseGeometry)()
        nh = 0
        If Not geoNose Is Nothing Then
            nh = geoNose.nh(SellaVia.Measurement.Linear.mm)
        End If

        ' Must run before the queries: it fills _VCombi0 and _MCombi0 with the group-0 ranges used
        ' in the arguments below.
        FillCombiGroupMVList()
        ' Only HT elements whose midpoint lies in this section reach the optimiser, and the same
        ' list is consumed later in its order.
        HTElementsWithinCurrentLayingSection = GetHTElementsWithinCurrentLayingSection()
        _cuttingStrategy.HTElements = HTElementsWithinCurrentLayingSection
        _cuttingStrategy.Geo = _GeoFemSync.Geo
        Dim cutOptElementList As IList(Of ICuttingElement) = _
                    _cuttingStrategy.GetElementList(_GeoFemSync.Geo.length, _
                                                    _Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization, _
                                                    _Pos.GeneralStatements.UsableElements.Elements100cm, _
                                                    _Pos.GeneralStatements.UsableElements.Elements50cm, _
                                                    _Pos.GeneralStatements.UsableElements.Elements25cm, _
                                                    _Pos.GeneralStatements.UsableElements.ElementsInfills, Direction)

        ' Without a cut list _ElementList stays Nothing.
        If cutOptElementList Is Nothing Then Exit Sub
        Dim maxLoadFactor1000 As Double = 0 '1000-Elemente
        Dim maxLoadFactor500 As Double = 0 '500-Elemente
        Dim maxLoadFactor250 As Double = 0 '250-Elemente
        'Die maximale Abminderung der Stege bzw. des LoadFaktor bestimmen um die richtigen 
        'Elemente für momenten- bzw. schubbeanspruchte Träger auswählen zu können.
        For i As Integer = 0 To cutOptElementList.Count - 1
            ' Lengths are compared with a 0.001 tolerance; infills and pieces of other lengths do
            ' not affect the factors. Example: two 1000 pieces with LoadFactor 0.8 and 0.6 give
            ' maxLoadFactor1000 = 0.8, used for every 1000 element.
            If Not TypeOf cutOptElementList(i) Is CutOptInfills Then
                If Math.Abs(cutOptElementList(i).Length - 1000) < 0.001 Then  'dLength=1000
                    maxLoadFactor1000 = Math.Max(maxLoadFactor1000, cutOptElementList(i).LoadFactor)
                ElseIf Math.Abs(cutOptElementList(i).Length - 500) < 0.001 Then  'dLength=500
                    maxLoadFactor500 = Math.Max(maxLoadFactor500, cutOptElementList(i).LoadFactor)
                ElseIf Math.Abs(cutOptElementList(i).Length - 250) < 0.001 Then  'dLength=250
                    maxLoadFactor250 = Math.Max(maxLoadFactor250, cutOptElementList(i).LoadFactor)
                End If
            End If
        Next

        'Prüfen, ob Auflast überwiegt.
        IsMomentNull = (Math.Abs(_MCombi0.Max) < 0.0001) And (Math.Abs(_MCombi0.Min) < 0.0001)


        ' One query per nominal length, all with the same group-0 moment and shear ranges but each
        ' with the highest load factor found for that length, so all pieces of one length share
        ' one template element.
        Dim hit2Data1_1000 As New HIT2DataArguments(geoHIT, 1000, _
                                           _Pos.GeneralStatements.InsulatingWidth, _
                                           _MCombi0.Max, 0, _MCombi0.Min, 0, _VCombi0.Max, 0, _VCombi0.Min, 0, _
                                           maxLoadFactor1000, _
                                           BearingProperties, _
                                           _Pos.GeneralStatements.MaximumUtilization, Direction, False) With {.WishElementHIT2Typs = _wishElementHIT2Typs}

        Dim hit2Data1_500 As New HIT2DataArguments(geoHIT, 500, _
                                           _Pos.GeneralStatements.InsulatingWidth, _
                                           _MCombi0.Max, 0, _MCombi0.Min, 0, _VCombi0.Max, 0, _VCombi0.Min, 0, _
                                           maxLoadFactor500, _
                                           BearingProperties, _
                                           _Pos.GeneralStatements.MaximumUtilization, Direction, False) With {.WishElementHIT2Typs = _wishElementHIT2Typs}

        Dim hit2Data1_250 As New HIT2DataArguments(geoHIT, 250, _
                                           _Pos.GeneralStatements.InsulatingWidth, _
                                           _MCombi0.Max, 0, _MCombi0.Min, 0, _VCombi0.Max, 0, _VCombi0.Min, 0, _
                                           maxLoadFactor250, _
                                           BearingProperties, _
                                           _Pos.GeneralStatements.MaximumUtilization, Direction, False) With {.WishElementHIT2Typs = _wishElementHIT2Typs}

        ' The reported forces are taken from the 1000 arguments only.
        StaticForces = hit2Data1_1000.StaticForces


        Dim selectableHIT2DataBase As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)()
        Dim selectableHIT2_1000 = selectableHIT2DataBase.GetSelectableElement(hit2Data1_1000)
        Dim selectableHIT2_500 = selectableHIT2DataBase.GetSelectableElement(hit2Data1_500)
        Dim selectableHIT2_250 = selectableHIT2DataBase.GetSelectableElement(hit2Data1_250)
        Dim totalLengthHIT As Double = 0
        ' When no length has a match, _ElementList stays Nothing from CreateElementList.
        If selectableHIT2_1000 Is Nothing And selectableHIT2_500 Is Nothing And selectableHIT2_250 Is Nothing Then
            'Bereich kann nicht mit Rippe-HIT2 belegt werden!

        Else
            _ElementList = New List(Of ISelectableHitElement)
            ' Copy of the section's HT list, consumed front to back as CutOptHT pieces appear, so
            ' the optimiser's HT order decides which element lands where.
            Dim retSelHTBearim = New List(Of ISelectableHitElement)(HTElementsWithinCurrentLayingSection)
            ' Index of the last element added; air gaps add none, so it can lag behind i.
            Dim ielm As Integer = -1
            For i As Integer = 0 To cutOptElementList.Count - 1
                ' Exact type test, so a subtype of CutOptElement is handled by the later branches.
                ' A required length without a database match discards the whole list.
                If cutOptElementList(i).GetType Is GetType(CutOptElement) Then
                    If Math.Abs(cutOptElementList(i).Length - 1000) < 0.001 Then  'dLength=1000
                        If selectableHIT2_1000 Is Nothing Then
                            _ElementList = Nothing
                            Exit Sub
                        Else
                            ' Cloned so each piece gets its own xStart and xEnd instead of sharing
                            ' the template's.
                            _ElementList.Add(CType(selectableHIT2_1000.Clone, ISelectableHitElement))
                        End If

                    ElseIf Math.Abs(cutOptElementList(i).Length - 500) < 0.001 Then  'dLength=500
                        If selectableHIT2_500 Is Nothing Then
                            _ElementList = Nothing
                            Exit Sub
                        Else
                            _ElementList.Add(CType(selectableHIT2_500.Clone, ISelectableHitElement))
                        End If
                    ElseIf Math.Abs(cutOptElementList(i).Length - 250) < 0.001 Then  'dLength=250
                        If selectableHIT2_250 Is Nothing Then
                            _ElementList = Nothing
                            Exit Sub
                        Else
                            _ElementList.Add(CType(selectableHIT2_250.Clone, ISelectableHitElement))
                        End If
                    End If
                ElseIf TypeOf cutOptElementList(i) Is CutOptInfills Then
                    ' Infills are looked up per piece because their length varies with the cut.
                    Dim hit2FK1_x As New HIT2FKDataArguments(_Pos.GeneralStatements.InsulatingWidth, geoHIT, cutOptElementList(i).Length)
                    Dim selectableInfill As ISelectableHitElement = selectableHIT2DataBase.GetSelectableElement(hit2FK1_x)
                    If selectableInfill Is Nothing Then
                        _ElementList = Nothing
                        Exit Sub
                    End If
                    _ElementList.Add(selectableInfill)
                ElseIf TypeOf cutOptElementList(i) Is CutOptAirGab Then
                    ' An air gap only moves the running position; nothing is added and ielm does
                    ' not advance.
                    totalLengthHIT += cutOptElementList(i).Length
                    Continue For
                ElseIf TypeOf cutOptElementList(i) Is CutOptHT Then
                    _ElementList.Add(retSelHTBearim.First)
                    retSelHTBearim.Remove(retSelHTBearim.First)
                End If
                ' Each added element starts at the running position and ends after its own
                ' Element.Length. Example: an element of length 1000, a 20 air gap, then an infill
                ' of length 150 give 0..1000 and 1020..1170.
                ielm += 1
                _ElementList(ielm).xStart = totalLengthHIT
                totalLengthHIT += _ElementList(ielm).Element.Length
                _ElementList(ielm).xEnd = totalLengthHIT
            Next
            If _Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit Then
                ' In CustomFit mode an overshoot above 1 clips the last element to the section
                ' length, e.g. length 2480 with a total of 2500 sets its xEnd to 2480; an
                ' overshoot up to 1 is kept.
                If totalLengthHIT - _GeoFemSync.Geo.length > 1 Then
                    _ElementList(ielm).xEnd = _GeoFemSync.Geo.length
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Ermittelt den Belastungsfall.
    ''' </summary>
    ''' <param name="m">maximal-/minimalMomente</param>
    ''' <param name="q">maximal/minimal Querkräfte</param>
    ''' <returns>Belasutungsfall</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetHitType(ByVal m As MinMax, ByVal q As MinMax) As String
        ' Both moments exactly zero gives a shear-only type, both at or below zero gives a
        ' slab-dependent type, and any positive moment gives "BD"; other slab types give an empty
        ' string. The "+-" prefix marks a negative minimum shear. Example: m = (Max 0, Min -4),
        ' q.Min = -1 on a cast-in-situ slab gives "+-BX-MOD".
        Dim hitType As String
        If m.Max = 0 And m.Min = 0 Then
            If q.Min < 0 Then
                hitType = "+-BQshort"
            Else
                hitType = "BQshort"
            End If
        Else
            If m.Min <= 0 And m.Max <= 0 Then
                Select Case _Pos.GeneralStatements.SlabType
                    Case SlabType.CastInSituSlab
                        If q.Min >= 0 Then
                            hitType = "BX-MOD"
                        Else
                            hitType = "+-BX-MOD"
                        End If
                    Case SlabType.PrefabricatedSlab
                        If q.Min >= 0 Then
                            hitType = "BF-MOD"
                        Else
                            hitType = "+-BF-MOD"
                        End If
                    Case Else
                        hitType = String.Empty
                End Select
            Else
                hitType = "BD"
            End If
        End If
        Return hitType
    End Function

    Public Overrides Sub FillCombiGroupMVList()
        Dim vi As Double
        ' Rebuilds the list from scratch and installs a fresh evaluation strategy on the bearing,
        ' so each call starts from new reaction sums.
        CombiGroupMVList.Clear()
        _SupportReaction = New FemSumPositivSumNegativPerSupport
        _FEBearing.SupportReactionEvaluationStategy = _SupportReaction
        ' Runs groups from last to first and inserts each at the front, so the list ends in group
        ' order and _VCombi0 and _MCombi0 keep group 0. With no groups Math.Max still gives one
        ' pass, for group 0.
        For i As Integer = Math.Max(1, FemBearingList.GetInstance.CombinationGroups.Count) - 1 To 0 Step -1
            _SupportReaction.Evaluated(_FEBearing.CombinationValueList("Vz").ExFromGroup(i))
            _VCombi0 = _SupportReaction.Result
            ' Dividing by length/1000 gives values per 1000 length units: a length of 2500 divides
            ' by 2.5.
            _VCombi0.Max /= _GeoFemSync.Geo.length / 1000
            _VCombi0.Min /= _GeoFemSync.Geo.length / 1000
            _SupportReaction.Evaluated(_FEBearing.CombinationValueList("M").ExFromGroup(i))
            _MCombi0 = _SupportReaction.Result
            _MCombi0.Max /= _GeoFemSync.Geo.length / 1000
            _MCombi0.Min /= _GeoFemSync.Geo.length / 1000

            ' A sign change shows as |Max+Min| differing from |Max|+|Min|: Max 5, Min -3 gives 2
            ' against 8, so True; Max 5, Min 2 gives 7 against 7, so False.
            VSignChanged = (Math.Abs(Math.Abs(_VCombi0.Max + _VCombi0.Min) - (Math.Abs(_VCombi0.Max) + Math.Abs(_VCombi0.Min))) > 0.001)
            MSignChanged = (Math.Abs(Math.Abs(_MCombi0.Max + _MCombi0.Min) - (Math.Abs(_MCombi0.Max) + Math.Abs(_MCombi0.Min))) > 0.001)
            vi = _VCombi0.Max
            Dim m = _MCombi0.Max
            ' vi and m keep whichever extreme has the larger magnitude, with its sign; on a tie
            ' Max is kept.
            If Math.Abs(_VCombi0.Min) > Math.Abs(vi) Then
                vi = _VCombi0.Min
            End If
            If Math.Abs(_MCombi0.Min) > Math.Abs(m) Then
                m = _MCombi0.Min
            End If
            ' The result overwrites hitType on each pass, so group 0's type remains after the
            ' loop.
            hitType = GetHitType(_MCombi0, _VCombi0)
            CombiGroupMVList.Insert(0, New MaV(m, vi, _MCombi0, _VCombi0))

        Next
    End Sub

    Private Function GetHTElementsWithinCurrentLayingSection() As List(Of ISelectableHitElement)
        Dim lhbe As New List(Of ISelectableHitElement)

        ' No HT elements yields an empty list, never Nothing, which the caller copies and hands
        ' on.
        If HTElements Is Nothing OrElse HTElements.Count = 0 Then
            Return lhbe
        End If

        For i As Integer = 0 To HTElements.Count - 1
            ' An element belongs to this section when its midpoint lies within the section bounds
            ' widened by 0.1 on each side; e.g. an element spanning 0..200 is tested at 100.
            Dim x = (HTElements(i).xEnd + HTElements(i).xStart) / 2
            If x >= _GeoFemSync.Geo.xStart - 0.1 And x <= _GeoFemSync.Geo.xEnd + 0.1 Then
                lhbe.Add(HTElements(i))
            End If
        Next
        Return lhbe
    End Function
End Class
