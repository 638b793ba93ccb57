' Holds one straight laying section between two points, fills it with the selectable elements
' produced by the laying strategies of its sub sections, and keeps a per-type summary list of
' those elements up to date. Start is the entry point: it drops the old elements and their
' subscriptions, asks each sub section's strategies for elements, rebuilds the summaries through
' CreateSumList and the SetSum helpers, then subscribes to every element's change event and sets
' the status. Later edits to an element, or replacements of items in the element list, rebuild the
' summaries and raise ElementChanged with the element's index. Clone and the serialization members
' round-trip the section through a binary formatter, carrying the service provider in the
' streaming context. Sort reorders the alternatives of each Hit2 element by the sorting chosen in
' the project model.
Imports System.Runtime.Serialization
Imports HIT.Contract
Imports FentaVan.Extensions
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Imports SellaVia.Common
Imports HIT.Project


''' <summary>
''' Because the class implements ISerializable, the binary formatter calls GetObjectData and the
''' (info, context) constructor instead of copying fields, so only the values written in
''' GetObjectData reach a clone.
''' </summary>
<Serializable>
Public Class LayingSection
    Implements ILayingSection
    Implements ISerializable


    ''' <summary>
    ''' Copied into every laying strategy before it is asked for elements in Start.
    ''' </summary>
    Private _Direction As String
    Private _StartPoint As PointF
    Private _EndPoint As PointF
    ''' <summary>
    ''' Its BeforeElementChanged and AfterElementChanged events are subscribed in every constructor
    ''' that builds or restores the list, so a replaced item has its change handler moved to the new
    ''' item.
    ''' </summary>
    Private _ElementList As New SelectableHitElementList
    ''' <summary>
    ''' Holds at most one summary entry per element type; it is rebuilt from _ElementList by
    ''' CreateSumList.
    ''' </summary>
    Private _SumElementList As New List(Of IHitSumElements)
    Private _Status As New SelectionStatus
    Private _SubLayingSectionList As New List(Of ISubLayingSection)
    ''' <summary>
    ''' Straight-line distance between the start and end points, computed once in the point
    ''' constructor.
    ''' </summary>
    Private _Length As Double
    Private _Token As ILayingSectionToken = Nothing
    ''' <summary>
    ''' -1 means no count was given; any value of zero or more replaces the count of the first
    ''' summary entry whenever a new summary entry is added.
    ''' </summary>
    Private _inputElementsCount As Integer

    Public Event ElementChanged(sender As Object, e As ElementChangedEventArg) Implements ILayingSection.ElementChanged
    ''' <summary>
    ''' Used to look up IHitDataBase and IViewController. For a deserialized copy it is taken from
    ''' the streaming context, so it is Nothing when that context holds no IServiceProvider.
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider

    Private m_SortPriceAndBuildingPhysics As New SortPriceAndBuildingPhysics

    ''' <summary>
    ''' Sub laying sections.
    ''' </summary>
    Public ReadOnly Property SubLayingSectionList() As List(Of ISubLayingSection) Implements ILayingSection.SubLayingSectionList
        Get
            Return _SubLayingSectionList
        End Get
    End Property

    ''' <summary>
    ''' Direction in which layer is created.
    ''' </summary>
    Public ReadOnly Property Direction() As String Implements ILayingSection.Direction
        Get
            Return _Direction
        End Get
    End Property

    Public ReadOnly Property ElementList() As List(Of ISelectableHitElement) Implements ILayingSection.ElementList
        Get
            Return _ElementList
        End Get
    End Property

    Public ReadOnly Property EndPoint() As PointF Implements ILayingSection.EndPoint
        Get
            Return _EndPoint
        End Get
    End Property

    Public ReadOnly Property StartPoint() As PointF Implements ILayingSection.StartPoint
        Get
            Return _StartPoint
        End Get
    End Property

    Public ReadOnly Property SumElementList() As List(Of IHitSumElements) Implements ILayingSection.SumElementList
        Get
            Return _SumElementList
        End Get
    End Property

    Public ReadOnly Property Status() As ISelectionStatus Implements ILayingSection.Status
        Get
            Return _Status
        End Get
    End Property

    ''' <summary>
    ''' Total length covered by laying sections.
    ''' </summary>
    Public ReadOnly Property Length() As Double Implements ILayingSection.Length
        Get
            Return _Length
        End Get
    End Property

    ''' <summary>
    ''' Clones laying section.
    ''' </summary>
    Public Function Clone() As ILayingSection Implements ILayingSection.Clone
        ' Makes a deep copy by writing this section to memory and reading it back. The service
        ' provider goes in as the streaming context so that the deserialization constructor can
        ' hand it to the copy.
        Dim clonedSection As ILayingSection = Nothing

        Dim stream As MemoryStream = New MemoryStream()
        Dim formatter As BinaryFormatter = New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.All, m_serviceContainer))
        formatter.Serialize(stream, Me)
        ' The stream must be rewound, because the formatter reads from the current position, which
        ' is the end after Serialize.
        stream.Seek(0, SeekOrigin.Begin)
        clonedSection = CType(formatter.Deserialize(stream), ILayingSection)
        stream.Close()

        Return clonedSection
    End Function

    Public Function getAsSimple() As ISimpleLayingSection Implements ILayingSection.getAsSimple
        Return New SimpleLayingSection(Me)
    End Function

    ''' <summary>
    ''' The provider passes through ThrowIfNull before it is stored, and the list item handlers are
    ''' attached here so every constructor chain gets them.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider)

        'Note::
        'The following serviceContainer must POINT to the container,
        'not legacy one which we are migrating.
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        AddHandler _ElementList.BeforeElementChanged, AddressOf ElementList_BeforeElementChanged
        AddHandler _ElementList.AfterElementChanged, AddressOf ElementList_AfterElementChanged
    End Sub

    ''' <param name="direction">Horizontal or Vertical</param>
    ''' <param name="inputElementsCount">Elements count in the layer</param>
    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal direction As String, ByVal startPoint As PointF, ByVal endPoint As PointF, ByVal inputElementsCount As Integer)
        ' The chained constructor sets the count to -1, so the assignment that follows it here is
        ' the one that stays.
        Me.New(serviceContainer, direction, startPoint, endPoint)
        _inputElementsCount = inputElementsCount
    End Sub

    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal direction As String, ByVal startPoint As PointF, ByVal endPoint As PointF)
        Me.New(serviceContainer)
        Me._Direction = direction
        Me._StartPoint = startPoint
        Me._EndPoint = endPoint

        ' A new section always starts with exactly one sub section covering its whole length.
        Dim newSubLayingSection As New SubLayingSection
        Me._SubLayingSectionList.Add(newSubLayingSection)

        ' Euclidean distance; for example, start (0,0) and end (3,4) give sqrt(9 + 16) = 5, and
        ' the sub section then spans 0 to 5.
        Me._Length = Math.Sqrt((Math.Pow(endPoint.X - startPoint.X, 2) + Math.Pow(endPoint.Y - startPoint.Y, 2)))

        newSubLayingSection.xStart = 0
        newSubLayingSection.xEnd = Me._Length
        Me._inputElementsCount = -1

    End Sub

    ''' <summary>
    ''' Clear all list
    ''' </summary>
    Public Sub Clear()

        ' Handlers have to be removed before the list is emptied; after clearing, the old elements
        ' can no longer be reached to unsubscribe them.
        RemoveHandlerElementChanged()
        _ElementList.Clear()
        _SumElementList.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the elements from scratch. Within each sub section the strategies are tried in
    ''' order, and the first one that returns a list, even an empty one, supplies that sub section's
    ''' elements.
    ''' </summary>
    Public Sub Start()
        Clear()
        For n As Integer = 0 To Me._SubLayingSectionList.Count - 1
            Dim strategyElementList As List(Of ISelectableHitElement) = Nothing
            Dim layingStrategyList As List(Of ILayingSectionStrategy) = _SubLayingSectionList(n).LayingStrategyList
            For i As Integer = 0 To layingStrategyList.Count - 1
                ' Each strategy gets the section's direction before GetElementList is called,
                ' since the strategy works from it.
                layingStrategyList.Item(i).Direction = Me.Direction
                strategyElementList = layingStrategyList.Item(i).GetElementList()
                ' Every strategy that is tried writes its static forces, so the sub section ends
                ' up with the values of the last strategy asked, which is the one that supplied
                ' the elements when any did.
                _SubLayingSectionList(n).StaticForces = layingStrategyList.Item(i).StaticForces
                If (strategyElementList IsNot Nothing) Then
                    For k As Integer = 0 To strategyElementList.Count - 1
                        _ElementList.Add(strategyElementList.Item(k))
                    Next
                    Exit For
                End If
            Next
            ' If no strategy of a sub section gave elements, everything gathered so far is
            ' discarded, including elements of earlier sub sections; later sub sections can still
            ' add elements again.
            If (strategyElementList Is Nothing) OrElse (strategyElementList.Count = 0) Then
                _ElementList.Clear()
            End If
        Next
        If _ElementList.Count > 0 Then
            CreateSumList()
        End If

        ' Subscriptions are added only after all elements are in place, so each element in the
        ' final list gets exactly one handler.
        AddHandlerElementChanged()
        ' The status is OK only when there is at least one element and every sub section reports
        ' OK; for example, two sub sections with one not OK give a status that is not OK even with
        ' elements present.
        _Status.SetOK(_ElementList.Count > 0)
        If Status.OK Then
            _Status.SetOK(Not _SubLayingSectionList.Any(Function(value) Not value.Status.OK))
        End If
    End Sub

    ''' <summary>
    ''' Why should the LayingSection handle a message from the ui layer GridHit that the ELementtype should be Converted to. It makes no sense at all
    ''' this could be easily done in some ElementTypeDefaultChangedListeners SU 
    ''' </summary>
    Public Sub ElementTypeConvertTo(ByVal fromElementType As String, ByVal toElementType As String)
        Dim database As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)()

        ' Rebuilds the summaries from the current elements; nothing happens when the list is
        ' empty.
        If (_ElementList IsNot Nothing) AndAlso (_ElementList.Count > 0) Then

            CreateSumList()
        End If

    End Sub

    ''' <summary>
    ''' Chooses the summary class from the runtime type of the wrapped element; any other element
    ''' type yields Nothing.
    ''' </summary>
    Private Function CreateSumElements(ByVal currentElement As ISelectableHitElement) As IHitSumElements
        Dim toReturn As IHitSumElements
        If TypeOf (currentElement.Element) Is IHit2Element Then
            toReturn = New Hit2SumElements(currentElement)
        ElseIf TypeOf (currentElement.Element) Is IHTElement Then
            toReturn = New HTSumElements(currentElement)
        ElseIf TypeOf (currentElement.Element) Is Contract.Sc.IScElement Then
            toReturn = New SCSumElements(currentElement)
        ElseIf TypeOf (currentElement.Element) Is ITAElement Then
            toReturn = New TASumElements(currentElement)

        Else
            toReturn = Nothing
        End If
        Return toReturn

    End Function

    ''' <summary>
    ''' The summary list is rebuilt from zero on each call, so the counts always reflect the current
    ''' elements. Each element is routed by the generic type of its selectable wrapper.
    ''' </summary>
    Friend Sub CreateSumList()
        _SumElementList.Clear()
        For n As Integer = 0 To Me._ElementList.Count - 1

            If TypeOf Me._ElementList(n) Is ISelectableHitElement(Of IHit2Element) Then
                SetSumHit2Element(Me._ElementList(n))
            ElseIf TypeOf Me._ElementList(n) Is ISelectableHitElement(Of IHTElement) Then
                SetSumHTElement(Me._ElementList(n))
            ElseIf TypeOf Me._ElementList(n) Is ISelectableHitElement(Of Contract.Sc.IScElement) Then
                SetSumSCElement(Me._ElementList(n))
            ElseIf TypeOf Me._ElementList(n) Is ISelectableHitElement(Of ITAElement) Then
                SetSumTAElement(Me._ElementList(n))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Groups Hit2 elements by Type, counting them and keeping the highest shear and moment
    ''' utilisations seen for the group, together with the matching ratios and load factor.
    ''' </summary>
    Private Sub SetSumHit2Element(ByVal currentElement As ISelectableHitElement(Of IHit2Element))
        If currentElement IsNot Nothing Then
            Dim newElementType As Boolean = True
            For k As Integer = 0 To Me._SumElementList.Count - 1
                If TypeOf Me._SumElementList(k) Is IHit2SumElements Then
                    Dim sumElement As IHit2SumElements = Me._SumElementList(k)
                    If (Not currentElement.Element Is Nothing) AndAlso sumElement.Type = currentElement.Element.Type Then
                        sumElement.Count += 1
                        ' Strict comparison, so on a tie the first element's values stay; for
                        ' example, a stored utiliz_V of 0.6 and a new 0.8 take over 0.8 and that
                        ' element's load factor.
                        If Me._SumElementList(k).utiliz_V < currentElement.Element.utiliz_V Then
                            Me._SumElementList(k).LoadFactor = currentElement.Element.LoadFactor
                            Me._SumElementList(k).utiliz_V = currentElement.Element.utiliz_V
                            sumElement.V_to_utiliz_V = currentElement.Element.V_to_utiliz_V
                            sumElement.VRes_to_utiliz_V = currentElement.Element.VRes_to_utiliz_V
                        End If
                        ' When both checks pass, the load factor from the moment check is the one
                        ' that remains.
                        If Me._SumElementList(k).utiliz_M < currentElement.Element.utiliz_M Then
                            Me._SumElementList(k).LoadFactor = currentElement.Element.LoadFactor
                            Me._SumElementList(k).utiliz_M = currentElement.Element.utiliz_M
                            sumElement.M_to_utiliz_M = currentElement.Element.M_to_utiliz_M
                            sumElement.MRes_to_utiliz_M = currentElement.Element.MRes_to_utiliz_M
                        End If
                        newElementType = False
                        Exit For
                    End If
                End If
            Next
            If newElementType And Not currentElement.Element Is Nothing Then
                Me._SumElementList.Add(CreateSumElements(currentElement))
                ' A count given to the constructor replaces the count of the first summary entry,
                ' not of the entry just added.
                If _inputElementsCount >= 0 Then Me._SumElementList(0).Count = _inputElementsCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same grouping by Type for HT elements; each of the three utilisations is compared on its
    ''' own, and the load factor follows the last one that rose.
    ''' </summary>
    Private Sub SetSumHTElement(ByVal currentElement As ISelectableHitElement(Of IHTElement))
        If currentElement IsNot Nothing Then
            Dim newElementType As Boolean = True
            For k As Integer = 0 To Me._SumElementList.Count - 1
                If TypeOf Me._SumElementList(k) Is IHTSumElements Then
                    Dim sumElement As IHTSumElements = Me._SumElementList(k)
                    If (Not currentElement.Element Is Nothing) AndAlso sumElement.Type = currentElement.Element.Type Then
                        sumElement.Count += 1
                        If sumElement.utiliz_HII < currentElement.Element.utiliz_HII Then
                            sumElement.LoadFactor = currentElement.Element.LoadFactor
                            sumElement.utiliz_HII = currentElement.Element.utiliz_HII
                        End If
                        If sumElement.utiliz_HL < currentElement.Element.utiliz_HL Then
                            sumElement.LoadFactor = currentElement.Element.LoadFactor
                            sumElement.utiliz_HL = currentElement.Element.utiliz_HL
                        End If
                        If sumElement.utiliz_M < currentElement.Element.utiliz_M Then
                            sumElement.LoadFactor = currentElement.Element.LoadFactor
                            sumElement.utiliz_M = currentElement.Element.utiliz_M
                        End If
                        newElementType = False
                        Exit For
                    End If
                End If
            Next
            If newElementType And Not currentElement.Element Is Nothing Then
                Me._SumElementList.Add(CreateSumElements(currentElement))
                If _inputElementsCount >= 0 Then Me._SumElementList(0).Count = _inputElementsCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' SC elements are only counted per Type; no utilisation values are carried.
    ''' </summary>
    Private Sub SetSumSCElement(ByVal currentElement As ISelectableHitElement(Of Contract.Sc.IScElement))
        If currentElement IsNot Nothing Then
            Dim newElementType As Boolean = True
            For k As Integer = 0 To Me._SumElementList.Count - 1
                If TypeOf Me._SumElementList(k) Is Contract.Sc.IScSumElements Then
                    Dim sumElement As Contract.Sc.IScSumElements = Me._SumElementList(k)
                    If (Not currentElement.Element Is Nothing) AndAlso sumElement.Type = currentElement.Element.Type Then
                        sumElement.Count += 1

                        newElementType = False
                        Exit For
                    End If
                End If
            Next
            If newElementType And Not currentElement.Element Is Nothing Then
                Me._SumElementList.Add(CreateSumElements(currentElement))

                If _inputElementsCount >= 0 Then Me._SumElementList(0).Count = _inputElementsCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' TA elements are only counted per Type, as for SC elements.
    ''' </summary>
    Private Sub SetSumTAElement(ByVal currentElement As ISelectableHitElement(Of ITAElement))
        If currentElement IsNot Nothing Then
            Dim newElementType As Boolean = True
            For k As Integer = 0 To Me._SumElementList.Count - 1
                If TypeOf Me._SumElementList(k) Is ITASumElements Then
                    Dim sumElement As ITASumElements = Me._SumElementList(k)
                    If (Not currentElement.Element Is Nothing) AndAlso sumElement.Type = currentElement.Element.Type Then
                        sumElement.Count += 1

                        newElementType = False
                        Exit For
                    End If
                End If
            Next
            If newElementType And Not currentElement.Element Is Nothing Then
                Me._SumElementList.Add(CreateSumElements(currentElement))

                If _inputElementsCount >= 0 Then Me._SumElementList(0).Count = _inputElementsCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each call adds another subscription to every current element. Start calls it once per
    ''' rebuild, after Clear has taken the old subscriptions off.
    ''' </summary>
    Private Sub AddHandlerElementChanged()
        For n As Integer = 0 To Me._ElementList.Count - 1
            AddHandler Me._ElementList.Item(n).ElementChanged, AddressOf ElementList_ElementChanged
        Next
    End Sub
    ''' <summary>
    ''' Empty slots in the list are skipped, because there is no event to detach from them.
    ''' </summary>
    Private Sub RemoveHandlerElementChanged()
        For n As Integer = 0 To Me._ElementList.Count - 1
            If Me._ElementList.Item(n) IsNot Nothing Then
                RemoveHandler Me._ElementList.Item(n).ElementChanged, AddressOf ElementList_ElementChanged
            End If
        Next
    End Sub

    ''' <summary>
    ''' Centralece all events of ELementList.
    ''' </summary>
    Private Sub ElementList_ElementChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Any change to an element can change its type or utilisation, so the summaries are
        ' rebuilt before owners are told.
        CreateSumList()

        'Identify which Element is changed and let the owner, GridHIT, know by the
        'RaiseEvent call. The index of the element in ElementList is passed.
        Dim elementIndex As Integer
        ' The sender is matched by reference; if it is not found, elementIndex stays at its
        ' default of 0.
        For k As Integer = 0 To Me._ElementList.Count - 1
            If sender Is ElementList(k) Then
                elementIndex = k
                Exit For
            End If
        Next

        OnElementChanged(elementIndex)
    End Sub
    ''' <summary>
    ''' Runs before an item at e.Index is replaced, so the old item stops feeding
    ''' ElementList_ElementChanged.
    ''' </summary>
    Private Sub ElementList_BeforeElementChanged(ByVal sender As Object, ByVal e As ElementChangedEventArgs)
        'Since we are chaning referrence in case insert or remove, which isc done here by just assigning null
        'We need to remove attached event by hand
        If _ElementList.Item(e.Index) IsNot Nothing Then
            RemoveHandler _ElementList.Item(e.Index).ElementChanged, AddressOf ElementList_ElementChanged
        End If
    End Sub
    ''' <summary>
    ''' Runs after the replacement: the new item at the same index is subscribed and the summaries
    ''' are rebuilt to include it.
    ''' </summary>
    Private Sub ElementList_AfterElementChanged(ByVal sender As Object, ByVal e As ElementChangedEventArgs)
        If _ElementList.Item(e.Index) IsNot Nothing Then
            AddHandler _ElementList.Item(e.Index).ElementChanged, AddressOf ElementList_ElementChanged
        End If
        CreateSumList()
    End Sub

    ''' <summary>
    ''' Announce ElementChanged Event to subscriber
    ''' </summary>
    Protected Sub OnElementChanged(elementIndex As Integer)

        ' Raised with this section as sender, so a subscriber handling several sections can tell
        ' which one changed.
        RaiseEvent ElementChanged(Me, New ElementChangedEventArg(elementIndex, 0))
    End Sub

    Public Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData


        ' The key names must match the ones read in the deserialization constructor. Sub sections,
        ' the token and the service provider are not written.
        info.AddValue("Direction", Me._Direction)
        info.AddValue("StartPoint", Me._StartPoint)
        info.AddValue("EndPoint", Me._EndPoint)
        info.AddValue("ElementList", Me._ElementList)
        info.AddValue("SumElementList", Me._SumElementList)
        info.AddValue("Status", Me._Status)
        info.AddValue("Length", Me._Length)
        info.AddValue("InputElementsCount", Me._inputElementsCount)
    End Sub

    ''' <summary>
    ''' This constructor does not chain to Me.New. The sub section list starts empty, the input
    ''' element count is read as GetObjectData wrote it, and the service container is taken
    ''' from the streaming context when one is given there. Element change handlers are
    ''' attached only by Start.
    ''' </summary>
    Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)

        ' Values are read back under the keys written by GetObjectData, and each is cast to the
        ' type stored there.
        Me._Direction = info.GetString("Direction")
        Me._StartPoint = info.GetValue("StartPoint", GetType(PointF))
        Me._EndPoint = info.GetValue("EndPoint", GetType(PointF))
        Me._ElementList = info.GetValue("ElementList", GetType(SelectableHitElementList))
        Me._SumElementList = info.GetValue("SumElementList", GetType(List(Of IHitSumElements)))

        Me._Status = info.GetValue("Status", GetType(SelectionStatus))

        Me._Length = info.GetDouble("Length")

        Me._inputElementsCount = info.GetInt32("InputElementsCount")

        m_serviceContainer = TryCast(context.Context, IServiceProvider)

        ' Attached again because this constructor does not chain to the one that attaches them;
        ' the restored list is a different object from the one created by the field initializer.
        AddHandler _ElementList.BeforeElementChanged, AddressOf ElementList_BeforeElementChanged
        AddHandler _ElementList.AfterElementChanged, AddressOf ElementList_AfterElementChanged


    End Sub


#Region "ILayingSectionToken"

    ''' <summary>
    ''' Plain storage; nothing in this class reads the token or serializes it, so a clone's token
    ''' starts as Nothing.
    ''' </summary>
    Public Property Token As ILayingSectionToken Implements ILayingSection.Token
        Get
            Return _Token
        End Get
        Set(value As ILayingSectionToken)
            _Token = value
        End Set
    End Property

#End Region


#Region "Sort"

    ''' <summary>
    ''' Sorts the alternative elements of each Hit2 element by the current sorting setting.
    ''' </summary>
    Public Sub Sort()

        ' Only elements whose wrapper is typed for IHit2Element are sorted; SC, HT and TA elements
        ' keep their order.
        Dim hit2ElementList As List(Of ISelectableHitElement(Of IHit2Element)) = ElementList.OfType(Of ISelectableHitElement(Of IHit2Element)).ToList

        ' The percentages are filled in before sorting because the Price and BuildingPhysics
        ' orderings read them.
        For Each element In hit2ElementList
            SetCostsPercentExpensive(element)
            SetBuildingPhysicsPercentDifference(element)
            ElementSorting(element)
        Next
    End Sub

    Private Sub SetCostsPercentExpensive(ByVal element As ISelectableHitElement)
        ' Alternatives whose MainType is FK are left out of both the minimum and the update, so
        ' their PercentExpensive keeps whatever value it had.
        Dim elementListOfCakes = From e In element.ElementList.OfType(Of IHit2Element)()
                                 Where Not e.MainType.Equals("FK")

        If elementListOfCakes.Any Then
            Dim minPrice = elementListOfCakes.Min(Function(n) n.Costs.Price)
            ' Gives each price as a percent above the cheapest; for example, with the cheapest at
            ' 80, a price of 100 gives (100 / 80 - 1) * 100 = 25, and the cheapest itself gives 0.
            elementListOfCakes.ToList.ForEach(Sub(n) n.Costs.PercentExpensive = (n.Costs.Price / minPrice - 1) * 100)
        End If

    End Sub

    Private Sub SetBuildingPhysicsPercentDifference(ByVal element As ISelectableHitElement)
        Dim elementListOfCakes = From e In element.ElementList.OfType(Of IHit2Element)()
                                 Where Not e.MainType.Equals("FK")

        If elementListOfCakes.Any Then
            Dim minLamda = elementListOfCakes.Min(Function(n) n.BuildingPhysics.ThermalConductivity_Lamda)
            ' Same scheme on thermal conductivity: with a lowest lambda of 0.04, a value of 0.05
            ' gives (0.05 / 0.04 - 1) * 100 = 25.
            elementListOfCakes.ToList.ForEach(Sub(n) n.BuildingPhysics.PercentDifference = (n.BuildingPhysics.ThermalConductivity_Lamda / minLamda - 1) * 100)
        End If

    End Sub

    Private Sub ElementSorting(ByVal element As ISelectableHitElement(Of IHit2Element))
        ' The sorting mode comes from the project model, reached through the service provider.
        Dim position As HitPosition = Me.m_serviceContainer.GetService(Of IViewController).Model

        ' A negative default index means this element was never sorted. Its current order is then
        ' recorded as DefaultSortIndex, and the selected alternative's recorded position becomes
        ' the default selection.
        If element.DefaultSelecedIndex < 0 Then
            For k As Integer = 0 To element.ElementList.Count - 1
                element.ElementList(k).DefaultSortIndex = k
            Next
            element.DefaultSelecedIndex = element.Element.DefaultSortIndex
        End If

        Dim sortedElementList As List(Of IHit2Element) = Nothing
        Select Case position.GeneralStatements.ElementSorting

            Case Project.ElementSorting.Price
                ' OfType includes the FK alternatives here too, so they are ordered by whatever
                ' percent values they already hold.
                sortedElementList = (From n In element.ElementList.OfType(Of IHit2Element)()
                                     Order By n.Costs.PercentExpensive).ToList

            Case Project.ElementSorting.BuildingPhysics
                sortedElementList = (From n In element.ElementList.OfType(Of IHit2Element)()
                                     Order By n.BuildingPhysics.PercentDifference).ToList()

            Case Project.ElementSorting.Without
                'reset the default sort 
                sortedElementList = (From n In element.ElementList.OfType(Of IHit2Element)()
                                     Order By n.DefaultSortIndex).ToList()

            Case Project.ElementSorting.PRICEANDBUILDINGPHYSICS
                sortedElementList = ElementSortingPriceAndBuildingPhysics(element)

        End Select

        ' An empty or missing result leaves the list and the selection untouched, including for a
        ' sorting mode not listed above.
        If Not sortedElementList Is Nothing AndAlso sortedElementList.Count > 0 Then

            ' The list is refilled in place rather than replaced, so anything holding a reference
            ' to it sees the new order.
            element.ElementList.Clear()
            sortedElementList.ForEach(Sub(n) element.ElementList.Add(n))
            Select Case position.GeneralStatements.ElementSorting

                Case Project.ElementSorting.Without
                    'set default item if the user request sort by default
                    'otherwise let the default sort proc take care of the element element
                    element.Element = element.ElementList.Item(element.DefaultSelecedIndex)
                Case Else
                    ' In every other mode the first alternative after sorting becomes the
                    ' selection.
                    element.Element = element.ElementList.Item(0)

            End Select

        End If

    End Sub

    Private Function ElementSortingPriceAndBuildingPhysics(ByVal element As ISelectableHitElement(Of IHit2Element)) As List(Of IHit2Element)

        ' The combined ordering, and how it uses the element's SpecialSortOrder, is left to the
        ' shared SortPriceAndBuildingPhysics instance.
        Return m_SortPriceAndBuildingPhysics.GetSortedList(element.ElementList.OfType(Of IHit2Element), element.SpecialSortOrder)

    End Function

#End Region


End Class
