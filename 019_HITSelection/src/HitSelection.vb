' Builds and maintains the element selection for the laying sections of the current case
' selection. From that selection it derives a numbered list of distinct element types, each with a
' summed count and peak utilizations. The container must arrive through OnContainerLoadFinished
' before Start runs. Start clears earlier state, loads, checks and sorts the sections, and may
' restore a stored user choice from the model's results. It then runs the selection command,
' numbers positions, reads the precamber and sets the overall status. After Start, each section's
' ElementChanged event reruns the command and the numbering and is raised again as this class's
' own ElementChanged with the section index.
Imports System.ComponentModel
Imports SellaVia.Common
Imports HIT.Contract
Imports SellaVia.Services
Imports FentaVan.Extensions


Public Class HitSelection : Implements IHitSelection
    Implements IDelayLoadService
    Implements IView

    ''' <summary>
    ''' Nothing before Start has loaded sections and again after Clear; the element-changed handlers
    ''' are attached only while this holds a list.
    ''' </summary>
    Private _LayingSectionList As List(Of ILayingSection)

    ''' <summary>
    ''' Overall result flag, returned as the same object each time; Clear sets it false and
    ''' SetStatus recomputes it, but only at the end of Start.
    ''' </summary>
    Private _Status As New SelectionStatus


    ''' <summary>
    ''' One summed entry per distinct element Type, in order of first appearance across the
    ''' sections; an entry's index plus one is the position number written back into the section
    ''' elements.
    ''' </summary>
    Private _PosElementList As New List(Of IHitSumElements)
    Private _HitOverlap As IElementLapping
    ''' <summary>
    ''' Created together with the instance rather than taken from the container; it receives the
    ''' container on every Start and may return Nothing.
    ''' </summary>
    Private _CaseSelectionFactory As ICaseSelectionFactory = New HIT.Selection.CaseSelectionFactory
    ''' <summary>
    ''' Stays 0.0 until a Start finds a case selection; it is read again from that case selection on
    ''' every element change.
    ''' </summary>
    Private _PreCamber As Double = 0.0

    Private _SelectionCommand As IHitSelectionCommand
    Private _cuttingStrategy As HIT2CuttingOptimizationStrategy
    Private m_isLayingSectionYUpdating As Boolean = False

    Private m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Kept from Start so the element-changed handler can read the precamber again from the same
    ''' case selection.
    ''' </summary>
    Private m_CurrentCaseSelection As ICaseSelection

    Public Event ElementChanged(sender As Object, e As ElementChangedEventArg) Implements IHitSelection.ElementChanged

#Region "Property"


    ''' <summary>
    ''' Returns the runtime class name, so a derived class would report its own name.
    ''' </summary>
    Public ReadOnly Property Name As String Implements IHitSelection.Name
        Get
            Return Me.GetType().Name
        End Get
    End Property

    Public ReadOnly Property Status As ISelectionStatus Implements IHitSelection.Status
        Get
            Return Me._Status
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy, so callers see the sorting and element changes made here.
    ''' </summary>
    Public ReadOnly Property LayingSelectionList() As List(Of ILayingSection) Implements IHitSelection.LayingSelectionList
        Get
            Return Me._LayingSectionList
        End Get
    End Property

    Public Shared ReadOnly Property maxLengthOfPointSupport() As Double
        Get
            Return 900.0
        End Get
    End Property


    Public ReadOnly Property PosElementList() As List(Of IHitSumElements) Implements IHitSelection.PosElementList
        Get
            Return _PosElementList
        End Get
    End Property

    Public ReadOnly Property PreCamber As Double Implements IHitSelection.PreCamber
        Get
            Return _PreCamber
        End Get
    End Property
#End Region

    Public Sub OnContainerLoadFinished(container As IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        ' Start uses the lapping object, the command, and the model reached through this
        ' container, so this call has to come before the first Start.
        m_serviceContainer = container
        _HitOverlap = HIT.Selection.ElementLappingFactory.GetElementLapping(m_serviceContainer)
        _SelectionCommand = HitSelectionCommandFactory.GetHitSelectionCommand(container)
        _cuttingStrategy = New HIT2CuttingOptimizationStrategy(container)
        ' Registers this object as a view on the controller, which is how model property changes
        ' reach ModelPropertyChanged.
        CType(ServiceContainerExtensions.GetService(Of IViewController)(Me.m_serviceContainer), IController).Attach(Me)
    End Sub

    Public Sub Clear() Implements IHitSelection.Clear

        ' Acts only when sections are loaded. Handlers are detached before the list is emptied so
        ' the old sections stop calling back into this object, then the summed list and the status
        ' are reset.
        If _LayingSectionList IsNot Nothing Then
            Me.RemoveHandlerElementChanged()
            Me._LayingSectionList.Clear()
            Me._LayingSectionList = Nothing
            _PosElementList.Clear()
            _Status.SetOK(False)
        End If


    End Sub

    Public Sub Start() Implements IHitSelection.Start
        'Überprüfen alle Elemente werden umgelegt können
        'Nur unverbrauchte Elemente Eigenschaft.Status.OK anwählen

        Me.Clear()
        ' A fresh case selection is fetched on every Start; when none is available Start ends here
        ' with no sections and no summed elements.
        m_CurrentCaseSelection = _CaseSelectionFactory.GetCaseSelection(m_serviceContainer)

        If m_CurrentCaseSelection Is Nothing Then
            Return
        End If
        _LayingSectionList = m_CurrentCaseSelection.GetLayingSelectionList()


        ' The overlap check runs on the raw list first, then each section is sorted by its
        ' direction; the sort casts to the concrete LayingSection class, so every entry must be of
        ' that class.
        _HitOverlap.Check(_LayingSectionList)

        'Sortieren, die ganze die Verlegeabschnitte, ensprechend der Richtungen
        _LayingSectionList.ForEach(Sub(n) DirectCast(n, LayingSection).Sort())

        'Selection Element besser kann angenommen werden nur das erste Element für Alle Verlegeabschnitt ausgesucht wird 
        'Wenn die Regel geändert werden,kann später noch verändern
        '------------------------ Besseres Start ------------------------
        If Not Result.Automatic Then
            ' Result.Automatic is set false whenever the user changes an element, so a later Start
            ' tries to put the stored choices from Result.LayingSectionList back before the
            ' command runs.
            SelectElement(Result.LayingSectionList)
        End If
        '------------------------ Besseres Ende ------------------------
        'Verlegesummenfile von der Selection,noch ohne Anzahl ,mit gleicher Element alle zusammen 
        'als letztes Schleife immer mit Anzahl erneuern
        'In einem Verlegeabschnitt nur erste Element auswählen


        If _SelectionCommand IsNot Nothing Then
            'Abhängig von der _SelectionStrategy, die immer nachher noch verändern können., die Elementen_geschätz_Anzahl 
            ' nur in umgekehrt richtung suchen,dann könnte die Anzahl automaitisch redizieren.
            '----For umgekährtes richtung ---- 2 m 
            _SelectionCommand.LayingSectionList = _LayingSectionList
            ' The command gets the same list object and may change the chosen elements, which is
            ' why numbering and status come after it.
            _SelectionCommand.execute()
        End If

        'Add Handle die wenn der Benutzer das Element ändert oder die OT Fehler die Positionsnr. immer bleiben
        AddHandlerElementChanged()
        ' Numbering must follow the command, so that positions, counts and peak utilizations
        ' describe its final choice.
        SetPositionNumber()

        ' Read after the command has run, since the precamber comes from the case selection that
        ' the chosen elements belong to.
        _PreCamber = m_CurrentCaseSelection.GetPreCamber

        ' Setting Result Status reality not used and may be replace with greenprint here
        SetStatus()


    End Sub
    'Positionsnr. definieren mit PosElementList um Doppelsuchen zu verhindern
    Private Function CreateSumElements(ByVal currentElement As IHitSumElements) As IHitSumElements
        ' Picks the summed wrapper by the interface the element implements, testing Hit2, HT, Sc
        ' and TA in that order, so the first match wins. The element is then cast to the matching
        ' sum-element interface, which it must also implement. An element matching none of the
        ' four yields Nothing.
        If TypeOf (currentElement) Is IHit2Element Then
            Return New Hit2SumElements(CType(currentElement, IHit2SumElements))

        ElseIf TypeOf (currentElement) Is IHTElement Then
            Return New HTSumElements(CType(currentElement, IHTSumElements))
        ElseIf TypeOf (currentElement) Is Contract.Sc.IScElement Then
            Return New SCSumElements(CType(currentElement, Contract.Sc.IScSumElements))
        ElseIf TypeOf (currentElement) Is ITAElement Then
            Return New TASumElements(CType(currentElement, ITASumElements))
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Works in three passes over all sections, each stopping at the first Nothing section. Pass
    ''' one collects distinct Type strings and one new summed element per type. Pass two writes each
    ''' section element's position as its type's index plus one. Pass three resets and refills
    ''' counts and peak utilizations. Example: sections with types A, B and then B, C give A=1, B=2,
    ''' C=3, and B's count is the sum of both B entries.
    ''' </summary>
    Private Sub SetPositionNumber()
        'Summen Element summiert und numeriert 
        Dim elements As New List(Of String)
        ' Rebuilt from scratch on each call, so no entry from an earlier selection survives a
        ' change.
        Me._PosElementList.Clear()

        'Bestimmen von un_geordneten,un_numeriert SumElementList mit utiliz und advised
        If _LayingSectionList Is Nothing Then
            Return
        End If
        For numberLayingSection As Int32 = 0 To _LayingSectionList.Count - 1 Step 1

            If _LayingSectionList(numberLayingSection) Is Nothing Then
                Exit For
            End If
            For numberSumElemnt As Int32 = 0 To _LayingSectionList(numberLayingSection).SumElementList.Count - 1 Step 1

                ' Type is the key: an element whose Type is already listed adds no new summed
                ' entry, so the first element of each type becomes the template for its summed
                ' entry.
                If elements.Contains(_LayingSectionList(numberLayingSection).SumElementList(numberSumElemnt).Type) Then

                Else
                    elements.Add(_LayingSectionList(numberLayingSection).SumElementList(numberSumElemnt).Type)
                    Me._PosElementList.Add(Me.CreateSumElements(_LayingSectionList(numberLayingSection).SumElementList(numberSumElemnt)))
                End If
            Next
        Next

        'SumElementList nummerieren 
        For numberLayingSection As Int32 = 0 To _LayingSectionList.Count - 1 Step 1

            If _LayingSectionList(numberLayingSection) Is Nothing Then
                Exit For
            End If
            For numberSumElemnt As Int32 = 0 To _LayingSectionList(numberLayingSection).SumElementList.Count - 1 Step 1
                'In SumliazationList 
                Dim position As String = elements.IndexOf(_LayingSectionList(numberLayingSection).SumElementList(numberSumElemnt).Type) + 1
                CType(_LayingSectionList(numberLayingSection).SumElementList(numberSumElemnt), IHitElement).Position = position.ToString
            Next
        Next
        'Lesitung verfügbar 
        'Statt Mittelwert von Utiliz, Maximum von Utiliz ,neu ,dann kann die Nummerische Ändern Überplüfen(25.09.2017)
        For numberPosElement As Int32 = 0 To _PosElementList.Count - 1 Step 1 'For eines typs 
            ' Counts are zeroed so the loop below adds each section element exactly once, whatever
            ' count the new summed element started with.
            _PosElementList(numberPosElement).Count = 0
        Next

        For numberLayingSection As Int32 = 0 To _LayingSectionList.Count - 1 Step 1
            If _LayingSectionList(numberLayingSection) Is Nothing Then
                Exit For
            End If
            For numberSumElemnt As Int32 = 0 To _LayingSectionList(numberLayingSection).SumElementList.Count - 1 Step 1
                ' Same lookup as in pass two; the summed entry receives the same position string
                ' as the section elements of its type.
                Dim index As Int32 = elements.IndexOf(_LayingSectionList(numberLayingSection).SumElementList(numberSumElemnt).Type)
                CType(_PosElementList.Item(index), IHitElement).Position = (index + 1).ToString
                'SumElementList 
                _PosElementList(index).Count += _LayingSectionList(numberLayingSection).SumElementList(numberSumElemnt).Count

                'Utiliz V
                If _PosElementList(index).utiliz_V < LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt).utiliz_V Then
                    ' The summed entry keeps the highest shear utilization of its type, not the
                    ' mean; for example, values 0.6, 0.8 and 0.7 across sections leave 0.8.
                    _PosElementList(index).utiliz_V = LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt).utiliz_V
                    ' For Hit2 elements with line forces, the shear range and ratios are copied
                    ' from the same element that supplied the new maximum, so they describe that
                    ' element.
                    If TypeOf (LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt)) Is IHit2SumElements AndAlso TypeOf (CType(LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt), IHit2Element).StaticForces) Is IHit2StaticForcesLine Then
                        Dim orgActiveElement As IHit2SumElements = LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt)
                        Dim currActiveElement = DirectCast(_PosElementList(index), IHit2SumElements)
                        Dim orgStaticForcesLine As IHit2StaticForcesLine = _
                            DirectCast(DirectCast(LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt), IHit2Element).StaticForces, IHit2StaticForcesLine)
                        Dim currStaticForcesLine As IHit2StaticForcesLine = _
                            DirectCast(DirectCast(_PosElementList(index), IHit2Element).StaticForces, IHit2StaticForcesLine)
                        currStaticForcesLine.maxV.ValueSI = orgStaticForcesLine.maxV.ValueSI
                        currStaticForcesLine.minV.ValueSI = orgStaticForcesLine.minV.ValueSI
                        'set Hit2 ratio
                        currActiveElement.V_to_utiliz_V = orgActiveElement.V_to_utiliz_V
                        currActiveElement.VRes_to_utiliz_V = orgActiveElement.VRes_to_utiliz_V

                        ' The shear ratio is written by reflection into the private _Ved_Ratio
                        ' field; when the runtime type has no such field, that copy is skipped.
                        Dim field = currActiveElement.GetType().GetField("_Ved_Ratio", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
                        If Not field Is Nothing Then
                            field.SetValue(currActiveElement, orgActiveElement.Ved_Ratio)
                        End If
                    End If
                End If

                'utilizM
                If _PosElementList(index).utiliz_M < LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt).utiliz_M Then
                    ' Same rule for moment: the highest utilization wins and, for Hit2 elements
                    ' with line forces, its moment range and ratios come with it.
                    _PosElementList(index).utiliz_M = LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt).utiliz_M
                    If TypeOf (LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt)) Is IHit2SumElements AndAlso TypeOf (CType(LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt), IHit2Element).StaticForces) Is IHit2StaticForcesLine Then
                        Dim orgActiveElement As IHit2SumElements = LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt)
                        Dim currActiveElement = DirectCast(_PosElementList(index), IHit2SumElements)
                        Dim orgStaticForcesLine As IHit2StaticForcesLine = _
                            DirectCast(DirectCast(LayingSelectionList(numberLayingSection).SumElementList(numberSumElemnt), IHit2Element).StaticForces, IHit2StaticForcesLine)
                        Dim currStaticForcesLine As IHit2StaticForcesLine = _
                            DirectCast(DirectCast(_PosElementList(index), IHit2Element).StaticForces, IHit2StaticForcesLine)
                        currStaticForcesLine.maxM.ValueSI = orgStaticForcesLine.maxM.ValueSI
                        currStaticForcesLine.minM.ValueSI = orgStaticForcesLine.minM.ValueSI
                        'set Hit2 ratio
                        currActiveElement.M_to_utiliz_M = orgActiveElement.M_to_utiliz_M
                        currActiveElement.MRes_to_utiliz_M = orgActiveElement.MRes_to_utiliz_M
                        ' Mirrors the _Ved_Ratio copy for the moment ratio, also skipped when the
                        ' field does not exist.
                        Dim field = currActiveElement.GetType().GetField("_Med_Ratio", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
                        If Not field Is Nothing Then
                            field.SetValue(currActiveElement, orgActiveElement.Med_Ratio)
                        End If 'Med Ratio
                    End If
                End If

            Next
        Next

    End Sub


    ''' <summary>
    ''' Each non-Nothing section gets the handler once per Start; Start calls Clear first, which
    ''' removes the handlers, so repeated Starts do not stack them.
    ''' </summary>
    Private Sub AddHandlerElementChanged()
        If _LayingSectionList IsNot Nothing Then
            For index As Int32 = 0 To _LayingSectionList.Count - 1 Step 1
                If _LayingSectionList(index) IsNot Nothing Then
                    AddHandler _LayingSectionList(index).ElementChanged, AddressOf LayingSelectionList_ElementChanged
                End If
            Next
        End If
    End Sub

    Private Sub RemoveHandlerElementChanged()
        If _LayingSectionList IsNot Nothing Then
            For index As Int32 = 0 To _LayingSectionList.Count - 1 Step 1
                If _LayingSectionList(index) IsNot Nothing Then
                    RemoveHandler _LayingSectionList(index).ElementChanged, AddressOf LayingSelectionList_ElementChanged
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs when the user swaps an element in a section. The command re-evaluates the whole list,
    ''' then positions, counts and precamber are refreshed; SetStatus is not called on this path.
    ''' </summary>
    Private Sub LayingSelectionList_ElementChanged(sender As Object, e As ElementChangedEventArg)
        '-------------------Benutzer wählt das Bauteil um -----------------

        If _SelectionCommand IsNot Nothing Then

            _SelectionCommand.LayingSectionList = _LayingSectionList
            _SelectionCommand.execute()
        End If

        SetPositionNumber()

        _PreCamber = m_CurrentCaseSelection.GetPreCamber

        'LayingSectionID Index herausfinden für sender
        Dim index As Int32
        ' The sender is found by reference; if it is not in the list, the index keeps its default
        ' of 0.
        For layingSectionID As Int32 = 0 To _LayingSectionList.Count - 1 Step 1

            If LayingSelectionList.Item(layingSectionID) Is sender Then
                index = layingSectionID
                Exit For

            End If
        Next
        OnElementChanged(e.ElementIndex, index)

    End Sub

    Protected Sub OnElementChanged(elementIndex As Int32, layingSectionIndex As Int32)
        ' Marks the result as user-edited so that the next Start restores the stored selection
        ' instead of keeping only the automatic one.
        Result.Automatic = False
        RaiseEvent ElementChanged(Me, New ElementChangedEventArg(elementIndex, layingSectionIndex))
    End Sub


    ''' <summary>
    ''' OK only when the list exists and every section is non-Nothing, reports OK itself and has at
    ''' least one element; the first failing section sets false and returns.
    ''' </summary>
    Private Sub SetStatus()
        'Define Result Status reality not used and corresponding result may be replaced with greenprint here 
        If _LayingSectionList Is Nothing Then
            _Status.SetOK(False)
            Return

        Else
            'Alle Verlegeabschnitte müssen verordnet werden, in jedem Verlegeabschnitt min. ein Element ausgewählt, 
            For layingSectionID As Int32 = 0 To _LayingSectionList.Count - 1 Step 1

                'zu prüfen ob der Verlegeabschnitt nicht nothing ist und ok ist
                'Wenn nicht ist der Voraussetzung fehlt,_Status=false 

                If _LayingSectionList(layingSectionID) Is Nothing Then
                    _Status.SetOK(False)
                    Return
                End If

                If _LayingSectionList(layingSectionID).Status.OK = False Then
                    _Status.SetOK(False)
                    Return
                End If

                'In jedem Verlegeabschnitt mindestens ein Element wird ausgewählt
                If _LayingSectionList(layingSectionID).ElementList Is Nothing OrElse _LayingSectionList(layingSectionID).ElementList.Count = 0 Then
                    _Status.SetOK(False)
                    Return
                End If

            Next
        End If
        _Status.SetOK(True)

    End Sub

    ''' <summary>
    ''' Restores a stored selection only when it has exactly as many sections as the current list. A
    ''' stored list with no sections sets Result.Automatic back to True, so later Starts skip this
    ''' step.
    ''' </summary>
    Private Sub SelectElement(ByRef simpleLayingSection As List(Of ISimpleLayingSection))


        If simpleLayingSection IsNot Nothing Then

            Result.Automatic = simpleLayingSection.Count.Equals(0)
            If simpleLayingSection.Count.Equals(Me._LayingSectionList.Count) Then
                For layingSectionID As Int32 = 0 To Me._LayingSectionList.Count - 1 Step 1
                    If Not Me._LayingSectionList(layingSectionID).ElementList.Count.Equals(simpleLayingSection.Item(layingSectionID).ElementList.Count) Then
                        ' A section whose element count differs keeps its current selection;
                        ' the later sections are still restored.
                        Continue For
                    End If
                    For selectableHitElement As Int32 = 0 To Me._LayingSectionList(layingSectionID).ElementList.Count - 1 Step 1

                        ' A slot is restored only when its section matches the stored one at both
                        ' end points within Result.Delta and the element matches in its x range;
                        ' otherwise the current element stays.
                        If compareLayingSection(simpleLayingSection.Item(layingSectionID), Me._LayingSectionList(layingSectionID)) Then
                            Dim selectedHitElement As IHitElement = SelectedElement(Me._LayingSectionList(layingSectionID).ElementList.Item(selectableHitElement), simpleLayingSection.Item(layingSectionID).ElementList(selectableHitElement))
                            If selectedHitElement IsNot Nothing Then
                                Me._LayingSectionList(layingSectionID).ElementList(selectableHitElement).Element = selectedHitElement
                            End If
                        End If


                    Next

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the first candidate whose Type equals the stored Type, or Nothing when the x range
    ''' does not match or no candidate has that type.
    ''' </summary>
    Private Function SelectedElement(ByRef selectableHitElement As ISelectableHitElement, ByRef simple As ISimpleHitElement) As IHitElement
        If compareElement(selectableHitElement, simple) Then
            For Each item In selectableHitElement.ElementList
                If item.Type.Equals(simple.Type) Then
                    Return item
                End If
            Next
        End If
        Return Nothing
    End Function

    Private ReadOnly Property Result As Project.Results
        Get
            ' Looked up through the controller on every access, so it always reflects the current
            ' model, which must be a Project.HitPosition.
            Return CType(CType(ServiceContainerExtensions.GetService(Of IViewController)(Me.m_serviceContainer), IController).Model, Project.HitPosition).Results
        End Get
    End Property
    Private Function compareLayingSection(ByRef simpleLayingSection As ISimpleLayingSection, ByRef layingSection As ILayingSection) As Boolean
        'Nothing überprüfen auf simpleLayingSection und layingSecion

        If simpleLayingSection Is Nothing OrElse layingSection Is Nothing _
        Then
            Return False
        ElseIf Math.Abs(simpleLayingSection.Start.X - layingSection.StartPoint.X) > Result.Delta Then
            Return False
        ElseIf Math.Abs(simpleLayingSection.Start.Y - layingSection.StartPoint.Y) > Result.Delta Then
            Return False
        ElseIf Math.Abs(simpleLayingSection.Ende.X - layingSection.EndPoint.X) > Result.Delta Then
            Return False
        ElseIf Math.Abs(simpleLayingSection.Ende.Y - layingSection.EndPoint.Y) > Result.Delta Then
            Return False
        End If
        Return True
    End Function
    Private Function compareElement(ByRef selectableHitElement As ISelectableHitElement, ByRef simple As ISimpleHitElement) As Boolean

        If simple Is Nothing OrElse selectableHitElement Is Nothing Then
            Return False
        ElseIf Math.Abs(selectableHitElement.xStart - simple.xStart) > Result.Delta Then
            Return False
        ElseIf Math.Abs(selectableHitElement.xEnd - simple.xEnd) > Result.Delta Then
            Return False
        End If
        Return True
    End Function

    Public Function GetHIT2CuttingVariants(
                                            areaLength As Double,
                                            direction As String
                                          ) As System.Collections.Generic.IList(Of System.Collections.Generic.IList(Of ICuttingElement)) Implements IHitSelection.GetHIT2CuttingVariants

        ' The usable-element settings in the model's general statements decide which element kinds
        ' the strategy may use for the given length and direction; each variant in the result is a
        ' list of cutting elements.
        Dim position As Project.HitPosition = CType(CType(ServiceContainerExtensions.GetService(Of IViewController)(Me.m_serviceContainer), IController).Model, Project.HitPosition)
        Return _cuttingStrategy.GetHIT2CuttingVariants(
                                                        areaLength,
                                                        position.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization,
                                                        position.GeneralStatements.UsableElements.Elements100cm,
                                                        position.GeneralStatements.UsableElements.Elements50cm,
                                                        position.GeneralStatements.UsableElements.Elements25cm,
                                                        position.GeneralStatements.UsableElements.ElementsInfills,
                                                        direction
                                                      )

    End Function

    Private Sub setAllElementsForYDirection(layingSectionIndex As Int32, elementIndex As Int32)

        Dim layinSection As ILayingSection = LayingSelectionList(layingSectionIndex)
        Dim isYAbschnitt As Predicate(Of ILayingSection) =
            Function(section As ILayingSection) As Boolean
                Return section.Direction.Trim().Equals("y", StringComparison.CurrentCultureIgnoreCase) OrElse
                       section.Direction.Trim().Equals("-y", StringComparison.CurrentCultureIgnoreCase)
            End Function

        Dim position As Project.HitPosition = TryCast(CType(ServiceContainerExtensions.GetService(Of IViewController)(Me.m_serviceContainer), IController).Model, Project.HitPosition)
        If position IsNot Nothing AndAlso position.Geometry.GeometryCase = "Case3" AndAlso isYAbschnitt.Invoke(layinSection) AndAlso m_isLayingSectionYUpdating = False Then
            m_isLayingSectionYUpdating = True
            'all layingSection for axis with Y direction(-Y,Y) have the same or mirror element
            '--> change all elements into the same, even different element will a warning
            Dim activeElement As ISelectableHitElement = layinSection.ElementList(elementIndex)
            Dim maintype As String = activeElement.Element.MainType
            Dim allYLayingSection = From section As ILayingSection In LayingSelectionList
                                    Where isYAbschnitt(section)
                                    Select section
            allYLayingSection.ToList().ForEach(Sub(section)
                                                   Dim allElements = section.ElementList.Where(Function(element) element IsNot activeElement)
                                                   Dim otherElements = allElements.Where(Function(element) Not String.Equals(element.Element.MainType, activeElement.Element.MainType))
                                                   Dim selectableElements = From element As ISelectableHitElement In otherElements
                                                                            Where element.ElementList.Find(New Predicate(Of IHitElement)(Function(hitelement) String.Equals(hitelement.MainType, maintype))) IsNot Nothing
                                                                            Select element
                                                   selectableElements.ToList().ForEach(Sub(selectable)
                                                                                           selectable.Element = (From selects In selectable.ElementList
                                                                                                                 Select selects).FirstOrDefault(Function(hitelement) String.Equals(hitelement.MainType, maintype))


                                                                                       End Sub)

                                               End Sub)
            m_isLayingSectionYUpdating = False

        End If
    End Sub

    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        ' Only the element sorting setting is handled. Sections are sorted again in place, without
        ' rerunning the command or renumbering; nothing happens when no sections are loaded.
        Select Case e.PropertyName

            Case "GeneralStatements.ElementSorting"
                '-------------------Benutzer wählt Hoch- oder Querverlegen um -----------------
                '-------------------Automatisch geplante Verlegerichtung des Abschnitt kann um 180° umgedreht werden----------------
                '_LayingSectionList lesen,dann the same als oberen Vorgang
                If _LayingSectionList Is Nothing Then
                    Return
                End If
                _LayingSectionList.ForEach(Sub(n) DirectCast(n, LayingSection).Sort())

        End Select
    End Sub
End Class
