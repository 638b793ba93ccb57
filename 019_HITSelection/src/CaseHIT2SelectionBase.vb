' Builds the laying sections for two kinds of special elements of the current hit position, HT
' elements and transport anchors, and gathers them into one list shared by both kinds. For each
' kind, a Create...Elements call reads the model through the view controller and builds bearing
' properties from the bearing's X height offset and the slab's nomC. It then runs a laying section
' strategy chosen by geometry case and keeps that strategy's success flag and its X and Y element
' lists. A Create...LayingSections call then turns those lists into sections sorted by position
' within each direction, or builds sections from the margins stored in the model when the strategy
' failed. Because the section builders read the flags and lists left by the element step,
' Create...Elements must run before the matching Create...LayingSections.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Measurement.Linear
Imports HIT.Contract
Imports HIT.Project
Imports System.Drawing
Imports System.Math
Public Class CaseHIT2SelectionBase

    ''' <summary>
    ''' Holds the sections of every builder in this class, HT and TA, x and y alike. Each entry is
    ''' told apart only by its Direction string, "x" or "y", and the order within one direction
    ''' follows the insertion rule used below.
    ''' </summary>
    Protected m_LayingSelectionList As List(Of ILayingSection) = New List(Of ILayingSection)
    Protected m_ServiceProvider As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_ServiceProvider = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    ''' <summary>
    ''' Resolved on each read from the current model, so it follows whatever position the view
    ''' controller holds at that moment.
    ''' </summary>
    Public ReadOnly Property BearingPiece As BearingPieceType
        Get
            Return DirectCast(m_ServiceProvider.GetService(Of IViewController)().Model, HitPosition).Bearing.GetComponent(Of HitBearingBase).Piece
        End Get
    End Property

#Region "HT Elemente"
    ''' <summary>
    ''' Set by CreateHTElements to the strategy's full element list. It is left Nothing when the HT
    ''' feature is switched off in the model.
    ''' </summary>
    Protected m_HTElements As List(Of ISelectableHitElement) = Nothing
    ''' <summary>
    ''' The X and Y lists are written only by GetHTElements, as a side effect of running the
    ''' strategy. CreateHTLayingSectionsX and CreateHTLayingSectionsY then read them.
    ''' </summary>
    Protected m_HTElementsX As List(Of ISelectableHitElement) = Nothing
    Protected m_HTElementsY As List(Of ISelectableHitElement) = Nothing
    ''' <summary>
    ''' Private, so subclasses can read the HT outcome only through PostCheckHTElements. It decides
    ''' which branch the HT section builders take.
    ''' </summary>
    Private m_HTStrategyIsSuccessful As Boolean
    ''' <summary>
    ''' Creates a list of all hit elements
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CreateHTElements()

        m_HTElements = Nothing
        ' Reset to True before the feature check, so when HT elements are switched off the section
        ' builders still take the success branch rather than the margin fallback.
        m_HTStrategyIsSuccessful = True

        Dim vc = m_ServiceProvider.GetService(Of IViewController)()
        Dim pos = DirectCast(vc.Model, HitPosition)

        If pos.SpecialElements.HTElements.HTElements = True Then

            Dim bearing = DirectCast(pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            Dim geo = DirectCast(DirectCast(vc.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
            ' Uses the bearing's X-parallel height offset type and width in mm together with the
            ' geometry's nomC in mm. The strategy receives this object before it is started.
            Dim bearingProperties As IBearingProperties = New BearingProperties(bearing.HeightOffsetParallelToX.OffsetType, bearing.HeightOffsetParallelToX.Width(mm), geo.nomC(mm))

            m_HTElements = GetHTElements(bearingProperties)

        End If
    End Sub

    ''' <summary>
    ''' Returns a list of all hit elements based on a given bearing properties
    ''' </summary>
    ''' <param name="bearingProperties"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHTElements(ByVal bearingProperties As IBearingProperties) As List(Of ISelectableHitElement)

        ' The strategy is picked by the geometry case string: "Case4" gets its own variant and
        ' every other case, including Case6, uses the Case2 variant.
        Dim layingSectionStrategy As HTLayingSectionStrategy_Base

        Select Case DirectCast(DirectCast(m_ServiceProvider.GetService(Of IViewController)().Model, HitPosition).Geometry.GeometryCase, String)
            Case "Case4"
                layingSectionStrategy = New HTLayingSectionStrategy_Case4(m_ServiceProvider)
            Case Else
                layingSectionStrategy = New HTLayingSectionStrategy_Case2(m_ServiceProvider)
        End Select

        ' Assigned before Start so the strategy lays out against this bearing.
        layingSectionStrategy.BearingProperties = bearingProperties

        'Here all the stuff gets done >----------------------------------------------------|
        layingSectionStrategy.Start()

        ' These three reads must follow Start, since they take the strategy's results. Writing
        ' fields here is how the success flag and the per-direction lists reach the section
        ' builders.
        m_HTStrategyIsSuccessful = layingSectionStrategy.IsSuccessful

        m_HTElementsX = layingSectionStrategy.ElementsX
        m_HTElementsY = layingSectionStrategy.ElementsY

        Return layingSectionStrategy.GetElementList

    End Function

    ''' <summary>
    ''' Creates laying section x and y in the laying selection list
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CreateHTLayingSections()
        ' X sections are created before Y sections, but both go into the same list and are ordered
        ' only against sections of their own direction.
        CreateHTLayingSectionsX()
        CreateHTLayingSectionsY()
    End Sub

    ''' <summary>
    ''' Creates laying section x in the laying selection list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateHTLayingSectionsX()

        Dim ViewController = m_ServiceProvider.GetService(Of IViewController)()
        ' Every x section sits at the slab's L value in mm on the Y axis, and spans along X.
        Dim geo = DirectCast(DirectCast(ViewController.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
        'Calulation of hit laying section in x-direction
        If m_HTStrategyIsSuccessful = True Then

            If m_HTElementsX IsNot Nothing Then
                ' An empty list produces no sections, which is the same result the loop would
                ' give. It returns early without touching the shared list.
                If m_HTElementsX.Count = 0 Then
                    Exit Sub
                End If

                For Each htelement In m_HTElementsX

                    ' The element's xStart and xEnd become the X range of the section. For
                    ' example, an element with xStart 120 and xEnd 180 on a slab with L 2000 gives
                    ' points (120, 2000) to (180, 2000).
                    Dim HTLayingSection As New LayingSection(m_ServiceProvider, "x", New PointF(CSng(htelement.xStart), CSng(geo.L(mm))), New PointF(CSng(htelement.xEnd), CSng(geo.L(mm))))
                    Dim HTElementStrategy = New OneElementLayingSectionStrategy(htelement)
                    ' The first sub-section of the new section gets a strategy that wraps only
                    ' this element. Start then lays that single element.
                    HTLayingSection.SubLayingSectionList(0).LayingStrategyList.Add(HTElementStrategy)

                    HTLayingSection.Start()

                    ' Inserts before the first existing x section whose start is at or past this
                    ' section's end, keeping sorted, non-overlapping sections in order. With
                    ' existing x sections 0..100 and 200..300, a new 120..180 ends at 180, which
                    ' is at most 200, so it lands before 200..300. A new 150..250 ends past 200,
                    ' matches none and is appended.
                    For Each LayingSectionToCheck In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("x")
                        If HTLayingSection.EndPoint.X <= LayingSectionToCheck.StartPoint.X Then
                            Dim position As Integer = m_LayingSelectionList.IndexOf(LayingSectionToCheck)
                            m_LayingSelectionList.Insert(position, HTLayingSection)
                            Exit For
                        End If
                    Next
                    ' The Contains check tells whether the loop above already inserted the
                    ' section. If it did not, the section goes to the end of the list.
                    If m_LayingSelectionList.Contains(HTLayingSection) = False Then
                        m_LayingSelectionList.Add(HTLayingSection)
                    End If
                Next
            End If
        Else
            ' Fallback used when the HT strategy failed. Sections are built from the margins
            ' stored in the model instead of from laid elements, and no strategy is attached or
            ' started for them.
            Dim pos = DirectCast(ViewController.Model, HitPosition)

            Dim partCounts = pos.SpecialElements.HTElements.XHTElementsParts.Count '0, ggf. 1
            ' Half the span of each fallback section, in mm: the section runs from margin minus
            ' this value to margin plus it, so 10 mm wide, or 15 mm for insulating width SP.
            Dim partwidth = 5.0
            If pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP Then
                partwidth = 7.5
            End If
            Dim margin = 0.0
            For i = 0 To partCounts - 1 Step 1
                ' Margins add up, so each part's margin is measured from the previous part. With
                ' margins 300 and 200 and a half-width of 5, the sections span 295..305 and
                ' 495..505.
                margin += pos.SpecialElements.HTElements.XHTElementsParts(i).Margin(mm)

                Dim HTLayingSection As New LayingSection(m_ServiceProvider, "x", New PointF(CSng(margin - partwidth), CSng(geo.L(mm))), New PointF(CSng(margin + partwidth), CSng(geo.L(mm))))

                For Each LayingSectionToCheck In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("x")
                    If HTLayingSection.EndPoint.X <= LayingSectionToCheck.StartPoint.X Then
                        Dim position As Integer = m_LayingSelectionList.IndexOf(LayingSectionToCheck)
                        m_LayingSelectionList.Insert(position, HTLayingSection)
                        Exit For
                    End If
                Next
                If m_LayingSelectionList.Contains(HTLayingSection) = False Then
                    m_LayingSelectionList.Add(HTLayingSection)
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Creates laying section y in the laying selection list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateHTLayingSectionsY()

        Dim ViewController = m_ServiceProvider.GetService(Of IViewController)()
        Dim geo = DirectCast(DirectCast(ViewController.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
        'Calulation of hit laying section in y-direction
        If m_HTStrategyIsSuccessful = True Then
            If m_HTElementsY IsNot Nothing Then
                If m_HTElementsY.Count = 0 Then
                    Exit Sub
                End If

                For Each htelement In m_HTElementsY

                    ' For y sections the element's xStart and xEnd are used as the Y range at X 0.
                    ' An element with xStart 50 and xEnd 90 gives (0, 50) to (0, 90).
                    Dim HTLayingSection As New LayingSection(m_ServiceProvider, "y", New PointF(0.0F, CSng(htelement.xStart)), New PointF(0.0F, CSng(htelement.xEnd)))
                    Dim HTElementStrategy = New OneElementLayingSectionStrategy(htelement)
                    HTLayingSection.SubLayingSectionList(0).LayingStrategyList.Add(HTElementStrategy)

                    HTLayingSection.Start()

                    ' Same ordered insertion as for x, but it compares Y coordinates and looks
                    ' only at y sections.
                    For Each LayingSectionToCheck In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("y")
                        If HTLayingSection.EndPoint.Y <= LayingSectionToCheck.StartPoint.Y Then
                            Dim position As Integer = m_LayingSelectionList.IndexOf(LayingSectionToCheck)
                            m_LayingSelectionList.Insert(position, HTLayingSection)
                            Exit For
                        End If
                    Next
                    If m_LayingSelectionList.Contains(HTLayingSection) = False Then
                        m_LayingSelectionList.Add(HTLayingSection)
                    End If
                Next
            End If
        Else
            Dim pos = DirectCast(ViewController.Model, HitPosition)

            ' Same fallback as for x, taking the Y parts from the model with the same 5 or 7.5
            ' half-width.
            Dim partCounts = pos.SpecialElements.HTElements.YHTElementsParts.Count '0, ggf. 1
            Dim partwidth = 5.0
            If pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP Then
                partwidth = 7.5
            End If
            Dim margin = 0.0
            For i = 0 To partCounts - 1 Step 1
                ' Cumulative as in the x fallback. Margins 400 then 100 give centres at 400 and
                ' 500.
                margin += pos.SpecialElements.HTElements.YHTElementsParts(i).Margin(mm)

                Dim HTLayingSection As New LayingSection(m_ServiceProvider, "y", New PointF(0.0F, CSng(margin - partwidth)), New PointF(0.0F, CSng(margin + partwidth)))

                For Each LayingSectionToCheck In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("y")
                    If HTLayingSection.EndPoint.Y <= LayingSectionToCheck.StartPoint.Y Then
                        Dim position As Integer = m_LayingSelectionList.IndexOf(LayingSectionToCheck)
                        m_LayingSelectionList.Insert(position, HTLayingSection)
                        Exit For
                    End If
                Next
                If m_LayingSelectionList.Contains(HTLayingSection) = False Then
                    m_LayingSelectionList.Add(HTLayingSection)
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Checks if the HTElements Parts will laid out.
    ''' Optimizes check if not because of the laying and erasing of the hit elements.
    ''' Which couldn't be done by the start point.
    ''' Therefore all list were deleted
    ''' bearing with the size of the insulating width oversize the border of the slab.
    ''' </summary>
    ''' <param name="layingSection">is used to delete all that is not useful</param>
    ''' <remarks></remarks>
    Protected Sub PostCheckHTElements(ByVal layingSection As ILayingSection)

        ' Acts only on the HT outcome. When the HT strategy failed, the given section loses all
        ' laid elements and summed elements and is marked not OK. When it succeeded, the section
        ' is left unchanged.
        If m_HTStrategyIsSuccessful = False Then
            layingSection.ElementList.Clear()
            layingSection.SumElementList.Clear()
            DirectCast(layingSection.Status, SelectionStatus).SetOK(False)
        End If
    End Sub
#End Region

#Region "TA Elemente"
    ''' <summary>
    ''' TA counterparts of the HT fields. They are filled the same way by CreateTAElements and
    ''' GetTAElements.
    ''' </summary>
    Protected m_TAElements As List(Of ISelectableHitElement) = Nothing
    Protected m_TAElementsX As List(Of ISelectableHitElement) = Nothing
    Protected m_TAElementsY As List(Of ISelectableHitElement) = Nothing
    ''' <summary>
    ''' Protected, unlike the HT flag, so subclasses overriding the TA section builders can branch
    ''' on it.
    ''' </summary>
    Protected m_TAStrategyIsSuccessful As Boolean

    ''' <summary>
    ''' Creates a list of all TransportAnchors elements
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CreateTAElements()

        m_TAElements = Nothing

        ' Reset before the feature check, so with transport anchors switched off the TA builders
        ' take the success branch.
        m_TAStrategyIsSuccessful = True
        Dim vc = m_ServiceProvider.GetService(Of IViewController)()
        Dim pos = DirectCast(vc.Model, HitPosition)

        If pos.SpecialElements.TransportAnchors.TransportAnchors = True Then

            Dim bearing = DirectCast(pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            Dim geo = DirectCast(DirectCast(vc.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
            Dim bearingProperties As IBearingProperties = New BearingProperties(bearing.HeightOffsetParallelToX.OffsetType, bearing.HeightOffsetParallelToX.Width(mm), geo.nomC(mm))

            m_TAElements = GetTAElements(bearingProperties)

        End If
    End Sub

    ''' <summary>
    ''' Returns a list of all TransportAnchorss based on the given bearing properties
    ''' </summary>
    ''' <param name="bearingProperties"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTAElements(ByVal bearingProperties As IBearingProperties) As List(Of ISelectableHitElement)
        ' Three variants here: "Case4" and "Case5" each have their own, and all other geometry
        ' cases fall to Case2.
        Dim layingSectionStrategy As TALayingSectionStrategy_Base

        Select Case DirectCast(DirectCast(m_ServiceProvider.GetService(Of IViewController)().Model, HitPosition).Geometry.GeometryCase, String)
            Case "Case4"
                layingSectionStrategy = New TALayingSectionStrategy_Case4(m_ServiceProvider)
            Case "Case5"
                layingSectionStrategy = New TALayingSectionStrategy_Case5(m_ServiceProvider)
            Case Else
                layingSectionStrategy = New TALayingSectionStrategy_Case2(m_ServiceProvider)
        End Select

        layingSectionStrategy.BearingProperties = bearingProperties

        'Here all the stuff gets done >----------------------------------------------------|
        layingSectionStrategy.Start()

        ' Read after Start. The flag and the X and Y lists are handed to CreateTALayingSectionsX
        ' and CreateTALayingSectionsY through these fields.
        m_TAStrategyIsSuccessful = layingSectionStrategy.IsSuccessful
        m_TAElementsX = layingSectionStrategy.ElementsX
        m_TAElementsY = layingSectionStrategy.ElementsY

        Return layingSectionStrategy.GetElementList

    End Function

    ''' <summary>
    ''' Creates laying sections in the laying section list
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CreateTALayingSections()
        ' Both calls are overridable, so a subclass can change how TA sections are placed while
        ' keeping this order.
        CreateTALayingSectionsX()
        CreateTALayingSectionsY()
    End Sub

    ''' <summary>
    ''' Creates laying sections x in the laying section list
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub CreateTALayingSectionsX()

        Dim ViewController = m_ServiceProvider.GetService(Of IViewController)()
        Dim geo = DirectCast(DirectCast(ViewController.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
        'Calulation of TA laying section in x-direction
        If m_TAStrategyIsSuccessful = True Then
            If m_TAElementsX IsNot Nothing Then
                If m_TAElementsX.Count = 0 Then
                    Exit Sub
                End If
                For Each taelement In m_TAElementsX

                    ' Like the HT x sections: the anchor's xStart and xEnd span along X at the
                    ' slab's L value, and one wrapping strategy lays just this anchor.
                    Dim TALayingSection As New LayingSection(m_ServiceProvider, "x", New PointF(CSng(taelement.xStart), CSng(geo.L(mm))), New PointF(CSng(taelement.xEnd), CSng(geo.L(mm))))
                    Dim TAElementStrategy = New OneElementLayingSectionStrategy(taelement)
                    TALayingSection.SubLayingSectionList(0).LayingStrategyList.Add(TAElementStrategy)

                    TALayingSection.Start()

                    ' Ordered insertion among x sections. Because the list is shared, TA sections
                    ' are sorted in among HT sections already present.
                    For Each LayingSectionToCheck In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("x")
                        If TALayingSection.EndPoint.X <= LayingSectionToCheck.StartPoint.X Then
                            Dim position As Integer = m_LayingSelectionList.IndexOf(LayingSectionToCheck)
                            m_LayingSelectionList.Insert(position, TALayingSection)
                            Exit For
                        End If
                    Next
                    If m_LayingSelectionList.Contains(TALayingSection) = False Then
                        m_LayingSelectionList.Add(TALayingSection)
                    End If
                Next
            End If
        Else
            ' Fallback when the TA strategy failed. Unlike the HT fallback, the span comes from
            ' each part's own width rather than a fixed value.
            Dim pos = DirectCast(ViewController.Model, HitPosition)
            Dim partCounts = pos.SpecialElements.TransportAnchors.XTransportAnchorParts.Count '0, ggf. 1
            Dim margin = 0.0
            For i = 0 To partCounts - 1 Step 1
                margin += pos.SpecialElements.TransportAnchors.XTransportAnchorParts(i).Margin(mm)
                ' Half the part's width in mm. A part with margin 250 and width 40 gives a section
                ' from 230 to 270.
                Dim partwidth = pos.SpecialElements.TransportAnchors.XTransportAnchorParts(i).Width(mm) / 2

                Dim TALayingSection As New LayingSection(m_ServiceProvider, "x", New PointF(CSng(margin - partwidth), CSng(geo.L(mm))), New PointF(CSng(margin + partwidth), CSng(geo.L(mm))))

                For Each LayingSectionToCheck In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("x")
                    If TALayingSection.EndPoint.X <= LayingSectionToCheck.StartPoint.X Then
                        Dim position As Integer = m_LayingSelectionList.IndexOf(LayingSectionToCheck)
                        m_LayingSelectionList.Insert(position, TALayingSection)
                        Exit For
                    End If
                Next
                If m_LayingSelectionList.Contains(TALayingSection) = False Then
                    m_LayingSelectionList.Add(TALayingSection)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Creates laying sections y in the laying section list
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub CreateTALayingSectionsY()

        Dim ViewController = m_ServiceProvider.GetService(Of IViewController)()
        Dim geo = DirectCast(DirectCast(ViewController.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
        'Calulation of TA laying section in y-direction
        If m_TAStrategyIsSuccessful = True Then
            If m_TAElementsY IsNot Nothing Then
                If m_TAElementsY.Count = 0 Then
                    Exit Sub
                End If
                For Each taelement In m_TAElementsY

                    ' The anchor's xStart and xEnd become the Y range at X 0, as for HT y
                    ' sections.
                    Dim TALayingSection As New LayingSection(m_ServiceProvider, "y", New PointF(0.0F, CSng(taelement.xStart)), New PointF(0.0F, CSng(taelement.xEnd)))
                    Dim TAElementStrategy = New OneElementLayingSectionStrategy(taelement)
                    TALayingSection.SubLayingSectionList(0).LayingStrategyList.Add(TAElementStrategy)

                    TALayingSection.Start()

                    For Each LayingSectionToCheck In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("y")
                        If TALayingSection.EndPoint.Y <= LayingSectionToCheck.StartPoint.Y Then
                            Dim position As Integer = m_LayingSelectionList.IndexOf(LayingSectionToCheck)
                            m_LayingSelectionList.Insert(position, TALayingSection)
                            Exit For
                        End If
                    Next
                    If m_LayingSelectionList.Contains(TALayingSection) = False Then
                        m_LayingSelectionList.Add(TALayingSection)
                    End If

                Next
            End If
        Else
            Dim pos = DirectCast(ViewController.Model, HitPosition)
            ' Same fallback as for x, taking the Y anchor parts from the model.
            Dim partCounts = pos.SpecialElements.TransportAnchors.YTransportAnchorParts.Count '0, ggf. 1
            Dim margin = 0.0
            For i = 0 To partCounts - 1 Step 1
                margin += pos.SpecialElements.TransportAnchors.YTransportAnchorParts(i).Margin(mm)
                ' Half of each part's own width. Margins accumulate as in the x fallback, so
                ' margins 100 and 150 with width 20 give 90..110 and then 240..260.
                Dim partWidth = pos.SpecialElements.TransportAnchors.YTransportAnchorParts(i).Width(mm) / 2

                Dim TALayingSection As New LayingSection(m_ServiceProvider, "y", New PointF(0.0F, CSng(margin - partWidth)), New PointF(0.0F, CSng(margin + partWidth)))

                ' Same ordered insertion among y sections. Only the loop variable's name differs
                ' from the other builders.
                For Each lsts As ILayingSection In From n As ILayingSection In m_LayingSelectionList Where n.Direction.Equals("y")
                    If TALayingSection.EndPoint.Y <= lsts.StartPoint.Y Then
                        Dim position As Integer = m_LayingSelectionList.IndexOf(lsts)
                        m_LayingSelectionList.Insert(position, TALayingSection)
                        Exit For
                    End If
                Next
                If m_LayingSelectionList.Contains(TALayingSection) = False Then
                    m_LayingSelectionList.Add(TALayingSection)
                End If
            Next

        End If

    End Sub


#End Region

End Class
