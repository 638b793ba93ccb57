' Draws the selected laying sections of a HIT position in plan view. For every section in the
' selection's LayingSelectionList it adds one graphic per selected element, then either letter or
' position markings, plus dimension lines in "Case3". It then colours each graphic through
' ColorProxyController bindings. Init stores the position, and the calculation, selection and
' message events drive the work, most of them by calling Clear and then CreateNewGraphic. Clear
' and CreateNewGraphic share the _IsCleared flag and the m_bindings list. Message events recolour
' graphics in place: they map each graphic's Tag back to its element by hash code and count
' graphics in Collection order.
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Data.Graphic.Contracts
Imports HIT.Project
Imports FentaVan.Extensions
Imports Hardcodet.Util.Dependencies
Imports HIT.Contract
Imports HIT.Services
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>Shows the elements of the laying sections in plan.</summary>
Public Class GeoPlanLayingSections
    Inherits vp_PartPicture
    Implements IHITGraphic

    ''' <summary>
    ''' Set by Clear and reset by CreateNewGraphic, so a second Clear without a redraw in between
    ''' does nothing.
    ''' </summary>
    Private _IsCleared As Boolean = False
    Private _Pos As HitPosition = Nothing
    Private _GeoCase As String = String.Empty
    Private _GeoData As IGeoData
    Private _Calculation As HIT.Contract.ICalculation
    Private _HitSelection As HIT.Contract.IHitSelection
    Private _MessageSender As IMessageSender
    ''' <summary>
    ''' Subject of the last highlight applied by MessageSender_sent; empty means no highlight is
    ''' pending, so a Nothing value reapplies colours only once.
    ''' </summary>
    Private _OldMessageSubject As String = String.Empty
    ''' <summary>
    ''' When True, each section is shaded by its index and gets one letter marking, instead of type
    ''' colours and one position marking per element.
    ''' </summary>
    Private _LayingSectionColorOnly As Boolean = False
    Private m_showDetailElement As Boolean = False
    Private _IsAddHandler As Boolean = False
    ''' <summary>
    ''' Source of the three event services and of the ColorProxyController and IHitGraphicDataBase,
    ''' which are looked up again on each recolour or detail placement.
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' One-way colour bindings from the ColorProxyController to the current graphics; they are
    ''' disposed and rebuilt on every recolour and on Clear, so no binding outlives its graphic.
    ''' </summary>
    Private ReadOnly m_bindings As List(Of LambdaBinding)


    Public Property LayingSectionColorOnly As Boolean
        Set(ByVal value As Boolean)
            ' Clear and redraw only on an actual change, since this mode decides both the colours
            ' and which markings are created.
            If _LayingSectionColorOnly = value Then Return
            _LayingSectionColorOnly = value
            Call Clear()
            Call CreateNewGraphic()
        End Set
        Get
            Return _LayingSectionColorOnly
        End Get

    End Property

    ''' <summary>Initialisiert eine neue instanz von <see cref="GeoPlanLayingSections"/></summary>
    Sub New(ByVal serviceContainer As IServiceProvider)
        ' ThrowIfNull rejects a missing container at construction, since every service lookup goes
        ' through it.
        m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))
        m_bindings = New List(Of LambdaBinding)

        ' Any of the three services may come back Nothing; SetAddHandler and CreateNewGraphic
        ' check for that, not the constructor.
        _Calculation = m_serviceContainer.GetService(Of HIT.Contract.ICalculation)()
        _HitSelection = m_serviceContainer.GetService(Of HIT.Contract.IHitSelection)()
        _MessageSender = m_serviceContainer.GetService(Of IMessageSender)()

        ' Subscribing here lets events reach this graphic before Init; the _IsAddHandler guard
        ' keeps the later call from Init from subscribing twice.
        Call Me.SetAddHandler()

    End Sub

    ''' <summary>Gets or sets a value indicating whether the elements are drawn in detail.</summary>
    Public Property ShowDetailElement As Boolean
        Set(ByVal value As Boolean)
            ' Same rule as LayingSectionColorOnly: only a change rebuilds, here switching between
            ' simple shapes and placement by DetailElementPlacerPlan.
            If m_showDetailElement = value Then Return


            m_showDetailElement = value
            Call Clear()
            Call CreateNewGraphic()
        End Set
        Get
            Return m_showDetailElement
        End Get
    End Property

    ''' <summary>
    ''' Set the received even handler
    ''' </summary>
    ''' <remarks>Eable koppeln</remarks>
    Private Sub SetAddHandler()
        ' FreeObject resets _IsAddHandler, so after it a new Init subscribes again.
        If _IsAddHandler = False Then
            If _Calculation IsNot Nothing Then
                AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
                AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
            End If

            If _HitSelection IsNot Nothing Then
                AddHandler _HitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
            End If

            If _MessageSender IsNot Nothing Then
                AddHandler _MessageSender.Sent, AddressOf MessageSender_sent
            End If
            _IsAddHandler = True
        End If

    End Sub

    ''' <summary>Removes all Elements from the Container</summary>
    Public Overrides Sub Clear()
        ' Acts only once per drawn set of graphics; CreateNewGraphic sets _IsCleared back to
        ' False.
        If _IsCleared = False Then
            ' Bindings go first, so controller colour changes are no longer pushed into graphics
            ' that are about to be removed.
            m_bindings.ForEach(Sub(b) b.Dispose())
            m_bindings.Clear()

            'Remove Every Handler from mouseclick
            For j As Integer = 0 To Me.Collection.Count - 1

                ' Mouse over and click are switched off on each item that takes them before the
                ' base class drops it.
                If TypeOf Collection(j) Is IMouseClick Then
                    Dim Test As IMouseClick = CType(Collection(j), IMouseClick)
                    Test.allowMouseOver = False
                    Test.allowMouseClick = False

                End If
            Next

            MyBase.Clear()
            _IsCleared = True
        End If

    End Sub
    ''' <summary>Initiates the Elements and define them with their values.</summary>
    ''' <param name="position"></param>
    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init
        ' _Pos must be set here before any element is drawn: CreateHITElement reads its insulating
        ' width, and CreateNewGraphic reads its bearing in "Case3".
        _Pos = position
        _GeoCase = _Pos.Geometry.GeometryCase
        ' The slab geometry component is kept in _GeoData, while _GeoCase selects the "Case3"
        ' dimension lines in CreateNewGraphic.
        _GeoData = _Pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        Call Me.SetAddHandler()

    End Sub
    ''' <summary>
    ''' Initiates a Part to print.
    ''' </summary>
    ''' <param name="specification">?</param>
    Public Sub InitPrinting(ByVal specification As String) Implements IHITGraphic.InitPrinting

    End Sub

    ''' <summary>Re-draws the graph according to the changed component.</summary>
    ''' <param name="changedProperty">Component, that has changed.</param>
    Public Sub Modify(ByVal changedProperty As String) Implements IHITGraphic.Modify
        ' Only clears; CreateNewGraphic is called by the event handlers and by the two mode
        ' properties, not here.
        Call Clear()
    End Sub

    ''' <summary>
    ''' Clears the actual Sections when calculation ist clearing
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Calculation_Cleared(sender As Object, e As EventArgs)
        ' Leaves _IsCleared True until the next rebuild by Calculated, ElementChanged or a mode
        ' property.
        Call Clear()
    End Sub

    ''' <summary>
    ''' Call Methods
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Aufrufen</remarks>
    Private Sub Calculation_Calculated(sender As Object, e As EventArgs)
        ' Clear then redraw, as on a selection change: a new calculation comes without Cleared,
        ' and shapes of the old selection would find no element.
        Call Clear()
        Call CreateNewGraphic()

        Select Case _GeoCase
            Case "Case1_1"

            Case "Case1_2"

            Case "Case2"

            Case "Case3"

            Case "Case4"

            Case "Case5"

            Case "Case6"

        End Select
    End Sub


    ''' <summary>Method to create a new Graphic</summary>
    ''' <remarks></remarks>
    Friend Sub CreateNewGraphic()


        ' Without a selection or a section list there is nothing to draw, and _IsCleared stays as
        ' Clear left it.
        If _HitSelection Is Nothing Then Exit Sub
        If _HitSelection.LayingSelectionList Is Nothing Then Exit Sub

        ' Markings are collected here and added only after every element and dimension line, so
        ' they come last in Collection.
        Dim tmpPositionMarkingList As List(Of IMarking) = New List(Of IMarking)

        ' For Every Selected LayingSection
        For i As Integer = 0 To _HitSelection.LayingSelectionList.Count - 1

            ' A Nothing section draws nothing but still uses its index i, so letters and shades
            ' stay tied to the list position.
            If _HitSelection.LayingSelectionList(i) Is Nothing Then Continue For
            'For Every selected Element
            Dim SelectedList As List(Of ISelectableHitElement) = _HitSelection.LayingSelectionList(i).ElementList

            For j As Integer = 0 To SelectedList.Count - 1

                ' Each selected item is dispatched by its generic element type to
                ' CreateHITElement; items of any other element type are not drawn.
                If TypeOf SelectedList(j) Is ISelectableHitElement(Of IHit2Element) Then
                    Call CreateHITElement(DirectCast(SelectedList(j), ISelectableHitElement(Of IHit2Element)), tmpPositionMarkingList, i)

                ElseIf TypeOf SelectedList(j) Is ISelectableHitElement(Of IHTElement) Then

                    Call CreateHITElement(DirectCast(SelectedList(j), ISelectableHitElement(Of IHTElement)), tmpPositionMarkingList, i)

                ElseIf TypeOf SelectedList(j) Is ISelectableHitElement(Of ITAElement) Then
                    Call CreateHITElement(DirectCast(SelectedList(j), ISelectableHitElement(Of ITAElement)), tmpPositionMarkingList, i)

                End If
            Next

            ' In section-colour mode each section gets a single letter marking instead of one
            ' marking per element.
            If _LayingSectionColorOnly = True Then
                'create the new LayingSectionMarking

                Dim tmpLayingSectionMarking As LayingSectionMarkingWithReference = New LayingSectionMarkingWithReference(Me.Viewport)
                tmpPositionMarkingList.Add(tmpLayingSectionMarking)
                Dim tmpLayingSection As ILayingSection = _HitSelection.LayingSelectionList(i)
                ' The base point is the midpoint of the section's start and end, scaled by 1/1000:
                ' start X 0 and end X 3000 give (3000 + 0) / 2000 = 1.5.
                Dim tmpbasePoint As vp_Point = New vp_Point(
                    (Math.Max(tmpLayingSection.EndPoint.X, tmpLayingSection.StartPoint.X) + Math.Min(tmpLayingSection.EndPoint.X, tmpLayingSection.StartPoint.X)) / 2000,
                    ((Math.Max(tmpLayingSection.EndPoint.Y, tmpLayingSection.StartPoint.Y) + Math.Min(tmpLayingSection.EndPoint.Y, tmpLayingSection.StartPoint.Y)) / 2000))
                ' For Direction "ECK" the marking sits at the smaller Y of the two ends instead of
                ' the middle.
                If tmpLayingSection.Direction = "ECK" Then

                    tmpbasePoint.Y = Math.Min(tmpLayingSection.StartPoint.Y, tmpLayingSection.EndPoint.Y) / 1000

                End If
                ' The second point starts 0.25 to the right of the base point and is then driven
                ' by -45 degrees about it, which gives the marking its offset reference point.
                Dim tmpbasePoint2 As vp_Point = tmpbasePoint.Clone
                SellaVia.ViewGraphic.Geo.Move(tmpbasePoint2, 0.25, 0)
                SellaVia.ViewGraphic.Geo.DrivePoint_DEG(tmpbasePoint2, tmpbasePoint, -45)

                ' The label is a letter taken from the index: i = 0 gives ChrW(65), "A", and i = 2
                ' gives "C". The index text is passed as the second value.
                tmpLayingSectionMarking.SetValues(tmpbasePoint2, tmpbasePoint, ChrW(i + 65), i.ToString)

            End If

        Next

        'Add the Force markings
        If _GeoCase = "Case3" Then
            ' Dimension lines are added only when the position's bearing has a HitBearingBase
            ' whose Piece is BXECK.
            Dim tmpFix As HitBearingBase = DirectCast(_Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)

            If tmpFix IsNot Nothing AndAlso tmpFix.Piece = BearingPieceType.BXECK Then

                For tmpi As Integer = 0 To _HitSelection.LayingSelectionList.Count - 1

                    ' Picks sections with Direction "y" whose start and end X are both within
                    ' 0.001 of zero, that is, sections lying on the Y axis.
                    If _HitSelection.LayingSelectionList(tmpi).Direction = "y" And Math.Abs(_HitSelection.LayingSelectionList(tmpi).StartPoint.X) < 0.001 And Math.Abs(_HitSelection.LayingSelectionList(tmpi).EndPoint.X) < 0.001 Then

                        Dim tmpDimensionalLine As vp_Dimensional_Line
                        tmpDimensionalLine = New vp_Dimensional_Line(Me.Viewport)

                        Me.Add(tmpDimensionalLine)
                        ' The line runs along X = start X, from end Y to start Y, with no text,
                        ' and is scaled by 1/1000 like every coordinate.
                        tmpDimensionalLine.SetValue(_HitSelection.LayingSelectionList(tmpi).StartPoint.X / 1000, _HitSelection.LayingSelectionList(tmpi).EndPoint.Y / 1000, _HitSelection.LayingSelectionList(tmpi).StartPoint.X / 1000, _HitSelection.LayingSelectionList(tmpi).StartPoint.Y / 1000, "")

                    End If

                Next
            End If
        End If

        ' Add the positionMarkings
        For i As Integer = 0 To tmpPositionMarkingList.Count - 1
            ' Markings enter Collection only here, after all element graphics, so element graphics
            ' keep the order in which they were created.
            Me.Add(tmpPositionMarkingList(i))
        Next
        tmpPositionMarkingList.Clear()

        ' Colours are set only after all graphics are in Collection, since setColorAndBinding
        ' walks Collection.
        setColorAndBinding()

        ' Marks the set as drawn, so the next Clear removes it.
        _IsCleared = False
    End Sub

    ''' <summary>
    ''' Adds one graphic for a selected element of section i, drawn in section-local coordinates and
    ''' then moved and turned onto the section. In normal colour mode it also queues a position
    ''' marking for it.
    ''' </summary>
    Private Sub CreateHITElement(Of T As IHitElement)(ByVal SelElement As ISelectableHitElement(Of T), ByVal tmpPositionMarkingList As List(Of IMarking), ByVal i As Integer)

        ' Items without an element are skipped and get no marking.
        If SelElement Is Nothing OrElse SelElement.Element Is Nothing Then

            Exit Sub
        End If

        ' Detail mode hands the whole element, marking included, to CreateDetailedHitElement.
        If ShowDetailElement Then
            Call CreateDetailedHitElement(SelElement, tmpPositionMarkingList, i)
            Exit Sub
        End If

        Dim element As IGraphicHitElement
        'Hit2-Corner
        If SelElement.Element.Type.EndsWith("-COR") Then
            element = New CornerPolyElement(Me.Viewport)
        Else
            'We try it with a rectangle 
            'should be a good one for rectangles and for the elements with shim
            element = New RectangleElement()
        End If

        Me.Add(element)

        'Setting Popup and Click-Handlers
        element.ID = "HIT-Element"
        ' The Tag holds the selectable element's hash code; GetElement maps it back for colouring
        ' and for highlights in MessageSender_sent.
        element.Tag = SelElement.GetHashCode
        element.allowMouseOver = True
        element.allowHightlighting = True
        'Set Coordinates
        Dim tmpWidth As Double = 0
        ' The element's depth across the section is 80 for InsulatingWidth HP and 120 otherwise,
        ' scaled by 1/1000 like the coordinates.
        If _Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP Then
            tmpWidth = 80
        Else
            tmpWidth = 120
        End If

        ' Drawn along the local X axis from xStart to xEnd, with Y from 0 to the width, and then
        ' shifted to the section start.
        element.SetValue(SelElement.xStart / 1000, 0, SelElement.xEnd / 1000, tmpWidth / 1000)

        element.Move(_HitSelection.LayingSelectionList(i).StartPoint.X / 1000, _HitSelection.LayingSelectionList(i).StartPoint.Y / 1000)

        If TypeOf element Is RectangleElement Then

            ' The section angle in degrees comes from the slope from start to end: start (0,0) and
            ' end (1000,1000) give Atan(1) = 45. Angles within 0.01 of zero skip the turn.
            Dim sectionAngle As Double = Math.Atan((_HitSelection.LayingSelectionList(i).EndPoint.Y - _HitSelection.LayingSelectionList(i).StartPoint.Y) / (_HitSelection.LayingSelectionList(i).EndPoint.X - _HitSelection.LayingSelectionList(i).StartPoint.X)) * 180 / Math.PI
            If Math.Abs(sectionAngle) > 0.01 Then
                ' Turned about the section start, the same point the element was moved to.
                element.Drive(New vp_Point(_HitSelection.LayingSelectionList(i).StartPoint.X / 1000, _HitSelection.LayingSelectionList(i).StartPoint.Y / 1000), sectionAngle)
            End If

        ElseIf TypeOf SelElement.Element Is IHit2CornerElement Then
            ' Corner elements are turned by their own Rotation in degrees about the section start,
            ' instead of by the section angle; the test is on the element, not on the graphic.
            Dim tmpAlpha As Double = DirectCast(SelElement.Element, IHit2CornerElement).Rotation.Value(Degree.DEG)
            Dim tmpVector As vp_Point = New vp_Point With {.X = _HitSelection.LayingSelectionList(i).StartPoint.X / 1000, .Y = _HitSelection.LayingSelectionList(i).StartPoint.Y / 1000}
            element.Drive(tmpVector, tmpAlpha)
        End If
        If _LayingSectionColorOnly = False Then
            'get positionMarking
            'create the new positionMarking
            Dim tmpPositionMarking As PositionMarkingWithReference = New PositionMarkingWithReference(Me.Viewport)
            tmpPositionMarkingList.Add(tmpPositionMarking)

            ' Choose the base point of the marking
            Dim tmpbasePoint As vp_Point = element.CenterPoint
            Dim tmpbasePoint2 As vp_Point = tmpbasePoint.Clone

            ' Same 0.25 shift and -45 degree drive as the section letter markings.
            SellaVia.ViewGraphic.Geo.Move(tmpbasePoint2, 0.25, 0)
            SellaVia.ViewGraphic.Geo.DrivePoint_DEG(tmpbasePoint2, tmpbasePoint, -45)

            ' The label is the position found for the element's type in PosElementList, or empty
            ' if none; the type is passed as the second value.
            tmpPositionMarking.SetValues(tmpbasePoint2, tmpbasePoint, GetPositionMarking(SelElement.Element), SelElement.Element.Type)
        End If

    End Sub
    ''' <summary>
    ''' Detail mode looks up the element's stored graphic in IHitGraphicDataBase and lets
    ''' DetailElementPlacerPlan place it into this graphic together with its marking.
    ''' </summary>
    Private Sub CreateDetailedHitElement(Of T As IHitElement)(ByVal SelElement As ISelectableHitElement(Of T), ByVal tmpPositionMarkingList As List(Of IMarking), ByVal i As Integer)

        Dim tmpHitGraphicElement As IGraphicElement = m_serviceContainer.GetService(Of HIT.Data.Graphic.IHitGraphicDataBase)().GetGraphicElement(SelElement.Element)
        Dim selElementInLayingSection As SelectedElementInLayingSection = New SelectedElementInLayingSection(SelElement, _HitSelection.LayingSelectionList(i), tmpHitGraphicElement)
        Dim detailElementPlacer As DetailElementPlacerPlan = New DetailElementPlacerPlan

        ' The insulating width's enum value is converted with CInt and used as a length in
        ' millimetres.
        detailElementPlacer.Place(Me, selElementInLayingSection, MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(CInt(_Pos.GeneralStatements.InsulatingWidth), Linear.mm), _HitSelection.PosElementList, tmpPositionMarkingList)

    End Sub

    ''' <summary>
    ''' The first PosElementList entry with an equal Type wins; a type that is not listed yields an
    ''' empty string.
    ''' </summary>
    Private Function GetPositionMarking(ByVal element As IHitElement) As String
        For i = 0 To _HitSelection.PosElementList.Count - 1
            If _HitSelection.PosElementList(i).Type.Equals(element.Type) Then Return _HitSelection.PosElementList(i).Position
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' Event, when a Message is sended to change the color of the HitElements 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' 1. Uses the selected elements from the Combobox to set color
    ''' 2. Uses the selected positions from the Combobox to set color
    ''' </remarks>
    Private Sub MessageSender_sent(ByVal sender As Object, ByVal e As HIT.Contract.MessageEventArgs)

        ' Only subject/value messages are handled; any other message is ignored.
        If TypeOf e.Message Is HIT.Contract.IMessageSubjectValue Then

            Dim imsg As IMessageSubjectValue = DirectCast(e.Message, IMessageSubjectValue)
            ' A Nothing value ends a highlight: colours are reapplied from the controller, but
            ' only if a subject was highlighted before, so repeated resets do nothing.
            If imsg.Value Is Nothing Then

                If _OldMessageSubject.Length <> 0 Then
                    setColorAndBinding()

                    _OldMessageSubject = String.Empty
                    Viewport.Refresh()
                End If

            Else
                Select Case imsg.Subject
                    Case "Position"

                        ' Every element graphic whose element Type equals the value turns yellow,
                        ' in all sections.
                        Dim needle As String = imsg.Value.ToString
                        For i As Integer = 0 To Collection.Count - 1
                            If TypeOf Collection(i) Is IGraphicHitElement Then
                                Dim hitGraphicElement As IGraphicHitElement = CType(Collection(i), IGraphicHitElement)
                                If GetElement(hitGraphicElement.Tag).Element.Type = needle Then hitGraphicElement.FillColor = Color.Yellow
                            End If
                        Next

                        ' Remembering the subject lets a later Nothing value undo the highlight.
                        _OldMessageSubject = imsg.Subject
                        Me.Viewport.Refresh()

                    Case "PositionOnLayingSection"


                        ' The value holds a section index and a type separated by a comma, e.g.
                        ' "1, AB" gives "1" and "AB". Spaces are removed unless the text contains
                        ' "-HP" or "-SP"; in that case the raw parts are kept.
                        Dim values() As String = imsg.Value.ToString.Replace(" ", "").Split(","c)

                        If imsg.Value.ToString.Contains("-HP") Or imsg.Value.ToString.Contains("-SP") Then
                            values = imsg.Value.ToString.Split(","c)
                        End If
                        Dim laySecID As Integer = CInt(values(0))
                        Dim needle As String = values(1)

                        ' Range of element graphics for the section: the element counts of all
                        ' earlier sections are summed. With 3 and 4 elements and index 1, the
                        ' start is 3 and the end is 3 + 4 - 1 = 6.
                        Dim iStartID As Integer = 0
                        Dim iEndID As Integer = 0
                        For i As Integer = 0 To laySecID - 1
                            iStartID = iStartID + _HitSelection.LayingSelectionList(i).ElementList.Count
                        Next
                        iEndID = iStartID + _HitSelection.LayingSelectionList(laySecID).ElementList.Count - 1

                        ' Counts only IGraphicHitElements, in Collection order, relying on
                        ' CreateNewGraphic having added one graphic per selected element, section
                        ' by section.
                        Dim ii As Integer = -1
                        For i = 0 To Collection.Count - 1
                            If TypeOf Collection(i) Is IGraphicHitElement Then

                                ii += 1
                                If ii >= iStartID And ii <= iEndID Then
                                    Dim hitGraphicElement As IGraphicHitElement = CType(Collection(i), IGraphicHitElement)
                                    ' Within the section, only graphics whose element Type equals
                                    ' the value turn yellow.
                                    If GetElement(hitGraphicElement.Tag).Element.Type = needle Then hitGraphicElement.FillColor = Color.Yellow
                                End If
                            End If
                        Next

                        _OldMessageSubject = imsg.Subject
                        Me.Viewport.Refresh()

                    Case "LayingSection"

                        ' Same index range as PositionOnLayingSection, but every graphic of the
                        ' section turns SteelBlue.
                        Dim laySecId As Integer = CType(imsg.Value, Integer)
                        Dim iStartID As Integer = 0
                        Dim iEndID As Integer = 0
                        For i As Integer = 0 To laySecId - 1
                            iStartID = iStartID + _HitSelection.LayingSelectionList(i).ElementList.Count
                        Next
                        iEndID = iStartID + _HitSelection.LayingSelectionList(laySecId).ElementList.Count - 1

                        Dim ii As Integer = -1
                        For i = 0 To Collection.Count - 1
                            If TypeOf Collection(i) Is IGraphicHitElement Then
                                ii += 1
                                If ii >= iStartID And ii <= iEndID Then
                                    DirectCast(Collection(i), IGraphicHitElement).FillColor = Color.SteelBlue

                                End If
                            End If
                        Next

                        _OldMessageSubject = imsg.Subject
                        Me.Viewport.Refresh()

                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the first selected element, in any section, whose hash code equals the graphic's
    ''' Tag; returns Nothing if none matches.
    ''' </summary>
    Private Function GetElement(ByVal hashCode As Integer) As ISelectableHitElement
        For i = 0 To _HitSelection.LayingSelectionList.Count - 1
            Dim elementList As List(Of ISelectableHitElement) = _HitSelection.LayingSelectionList(i).ElementList
            For j = 0 To elementList.Count - 1
                If elementList(j).GetHashCode = hashCode Then Return elementList(j)
            Next
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' A changed selection rebuilds everything, so shapes never refer to elements that have left
    ''' the selection.
    ''' </summary>
    Private Sub HitSelection_ElementChanged(sender As Object, e As ElementChangedEventArg)
        Call Clear()
        Call CreateNewGraphic()
    End Sub
    ''' <summary>Clear for memory management.</summary>
    Public Overrides Sub FreeObject()
        ' Handlers come off after the base cleanup; resetting _IsAddHandler lets a later Init
        ' subscribe again.
        MyBase.FreeObject()
        If _Calculation IsNot Nothing Then
            RemoveHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            RemoveHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If
        If _HitSelection IsNot Nothing Then
            RemoveHandler _HitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If
        If _MessageSender IsNot Nothing Then
            RemoveHandler _MessageSender.Sent, AddressOf MessageSender_sent
        End If

        Me._IsAddHandler = False
    End Sub

    Private Sub setColorAndBinding()
        ' Old bindings are dropped first, so reapplying colours after a highlight does not stack a
        ' second binding on each graphic.
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        Dim colorController = m_serviceContainer.GetService(Of ColorProxyController)()

        ' Without a controller nothing is recoloured and no bindings exist, so the graphics keep
        ' their current colours.
        If ReferenceEquals(colorController, Nothing) Then Return

        For i As Integer = 0 To Me.Collection.Count - 1
            Dim elem As vp_ViewBase = Collection(i)
            ' Dimension lines take the controller's dimension colour and follow later changes to
            ' it through a one-way binding.
            If GetType(vp_Dimensional_Line).IsAssignableFrom(elem.GetType()) Then

                Dim dimeLine As vp_Dimensional_Line = elem
                dimeLine.LineColor = colorController.DimensionLineColor

                ' set binding
                m_bindings.Add(
                       LambdaBinding.BindOneWay(Of Color)(
                       Function() colorController.DimensionLineColor,
                       Function() dimeLine.LineColor)
                   )

            ElseIf GetType(IGraphicHitElement).IsAssignableFrom(elem.GetType()) Then

                Dim graphicsHitElement As IGraphicHitElement = CType(elem, IGraphicHitElement)

                ' The Tag's hash code links the graphic back to its selectable element.
                Dim hitElement As ISelectableHitElement = GetElement(graphicsHitElement.Tag)

                Call setHitElementColorAndBinding(graphicsHitElement, hitElement, colorController)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Colours one element graphic. In section-colour mode the colour comes from the index of the
    ''' section holding its element; otherwise it comes from the element's MainType, with a binding
    ''' that follows the controller.
    ''' </summary>
    Private Sub setHitElementColorAndBinding(ByVal graphicElement As IGraphicHitElement, ByVal hitElement As ISelectableHitElement, ByVal colorController As ColorProxyController)
        If _LayingSectionColorOnly = True Then

            ' Finds the index ii of the first section whose ElementList holds this exact element
            ' object, compared by reference.
            Dim fColor As Boolean = False
            Dim ii As Integer = 0
            Do Until ii >= _HitSelection.LayingSelectionList.Count
                Dim LayingSection As ILayingSection = _HitSelection.LayingSelectionList(ii)
                For tmpSelHitElementIndex As Integer = 0 To LayingSection.ElementList.Count - 1
                    fColor = LayingSection.ElementList(tmpSelHitElementIndex) Is hitElement
                    If fColor Then Exit For
                Next
                If fColor Then
                    Exit Do
                End If
                ii += 1
            Loop

            ' Green and blue step from 100 towards 255 in equal parts per section, with red fixed
            ' at 120. With 3 sections c2 = 155 / 3 ≈ 51.7, so section 0 gets 152 and section 2
            ' gets 255.
            Dim c1 As Integer = 100
            Dim c2 As Double = (255 - c1) / _HitSelection.LayingSelectionList.Count

            graphicElement.FillColor = Color.FromArgb(120, CInt(c1 + (c2 * (ii + 1))), CInt(c1 + (c2 * (ii + 1))))
        Else

            '!System Nothing -> enogh Color given?
            colorController.ThrowIfNull(NameOf(colorController))

            ' Each MainType listed here has its own controller colour, and the binding keeps the
            ' fill in step with later changes to that colour.
            Select Case hitElement.Element.MainType
                Case "BX"
                    graphicElement.FillColor = colorController.BX_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BX_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "BX-MOD"
                    graphicElement.FillColor = colorController.BXMOD_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BXMOD_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "BX-ECK"
                    graphicElement.FillColor = colorController.BXECK_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BXECK_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "BD"
                    graphicElement.FillColor = colorController.BD_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BD_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "BQ"
                    graphicElement.FillColor = colorController.BQ_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BQ_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "BQshort"
                    graphicElement.FillColor = colorController.BQshort_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BQshort_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "BQZ"
                    graphicElement.FillColor = colorController.BQZ_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BQZ_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "BQZshort"
                    graphicElement.FillColor = colorController.BQZshort_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.BQZshort_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "FK"
                    graphicElement.FillColor = colorController.FK_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.FK_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "VT"
                    graphicElement.FillColor = colorController.VT_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.VT_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "MV"
                    graphicElement.FillColor = colorController.MV_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.MV_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "MVX"
                    graphicElement.FillColor = colorController.MVX_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.MVX_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "MD"
                    graphicElement.FillColor = colorController.MD_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.MD_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "DD"
                    graphicElement.FillColor = colorController.DD_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.DD_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "ZV"
                    graphicElement.FillColor = colorController.ZV_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.ZV_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "ZD"
                    graphicElement.FillColor = colorController.ZD_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.ZD_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "ZVX"
                    graphicElement.FillColor = colorController.ZVX_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.ZVX_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "ZDX"
                    graphicElement.FillColor = colorController.ZDX_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.ZDX_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "DVL"
                    graphicElement.FillColor = colorController.DVL_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.DVL_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "DDL"
                    graphicElement.FillColor = colorController.DDL_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.DDL_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "MVXL"
                    graphicElement.FillColor = colorController.MVXL_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.MVXL_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "HT"
                    graphicElement.FillColor = colorController.HT_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.HT_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                Case "TA"
                    graphicElement.FillColor = colorController.TA_ElementColor
                    m_bindings.Add(
                        LambdaBinding.BindOneWay(Of Color)(
                        Function() colorController.TA_ElementColor,
                        Function() graphicElement.FillColor)
                    )
                    Exit Select

                ' Any MainType not listed above falls back to the default colour, bound like the
                ' others.
                Case Else
                    graphicElement.FillColor = colorController.DEFAULT_ElementColor
                    m_bindings.Add(
                      LambdaBinding.BindOneWay(Of Color)(
                      Function() colorController.DEFAULT_ElementColor,
                      Function() graphicElement.FillColor)
                  )
                    Exit Select
            End Select
        End If
    End Sub

End Class
