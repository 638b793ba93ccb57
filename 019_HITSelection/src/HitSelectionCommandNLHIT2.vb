' Runs as a selection command that does work only when the position has a second bearing way
' enabled. For each laying section, SplitLayingSection groups consecutive elements into segments
' and stores them as a LayingSectionSegmentListToken in the section's Token. AnalysisSegments then
' reads that token back, so the split must run first. If analysis leaves any segment without
' elements, the matching sub laying section and the section are marked not OK and the section's
' element lists are cleared. Otherwise the section's sum list is rebuilt.
Imports HIT.Contract
Imports HIT.Project
Imports FentaVan.Extensions

<HitSelectionAttribute(0, "All", "NL HIT2")>
Public Class HitSelectionCommandNLHIT2
    Implements [Contract].IHitSelectionCommand
    Private analysisSegmentHIT2 As SecondBearingWayHIT2
    Private serviceContainer As IServiceProvider
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        Me.serviceContainer = serviceContainer
        ' One analyzer instance is created here and reused for every section and segment.
        analysisSegmentHIT2 = New SecondBearingWayHIT2(serviceContainer)
    End Sub

    Public Property LayingSectionList As List(Of [Contract].ILayingSection) Implements [Contract].ISelectionStore.LayingSectionList

    Public Sub execute() Implements [Contract].IHitSelectionCommand.execute
        Dim controller = serviceContainer.GetService(Of SellaVia.Common.IViewController)()
        Dim locPosition = CType(controller.Model, HitPosition)
        If Not locPosition.GeneralStatements.With2ndBearingway Then
            Exit Sub
        End If
        ' LayingSectionList must be assigned before execute; the kernel does this just before
        ' calling it.
        For i = 0 To LayingSectionList.Count - 1
            SplitLayingSection(LayingSectionList(i))
            AnalysisSegments(LayingSectionList(i))
        Next
    End Sub
    Private Sub SplitLayingSection(ByVal layingSection As [Contract].ILayingSection)
        Dim locSegmentList As New LayingSectionSegmentListToken
        ' The token is assigned before the empty check, so a section without elements still ends
        ' up with an empty segment list.
        layingSection.Token = locSegmentList

        If layingSection.ElementList.Count = 0 Then Exit Sub
        Dim xEndSegment As Double = 0.0
        Dim locElement As ISelectableHitElement = Nothing
        Dim locSegment As LayingSectionSegment = Nothing
        ' The first element opens a segment and becomes the reference. A later element opens a new
        ' segment when its MainType differs from the reference, or, for ZVX, ZDX, DD and MVXL,
        ' when the shear bar diameters differ by more than 0.001. Elements of type FK never open a
        ' segment. Example: types A, A, FK, B give [A, A, FK] and [B]; FK, A, B give [FK, A] and
        ' [B].
        For i As Integer = 0 To layingSection.ElementList.Count - 1
            If locElement Is Nothing Then
                locElement = layingSection.ElementList(i)
                locSegment = New LayingSectionSegment
                locSegment.xStart = layingSection.ElementList(i).xStart
                locSegment.ElementList.Add(layingSection.ElementList(i))
                locSegmentList.Add(locSegment)
                xEndSegment = layingSection.ElementList(i).xEnd
            Else
                Dim differentSegment As Boolean = False
                If layingSection.ElementList(i).Element.MainType <> "FK" Then
                    If layingSection.ElementList(i).Element.MainType <> locElement.Element.MainType Then
                        differentSegment = True
                    ElseIf layingSection.ElementList(i).Element.MainType = "ZVX" Or
                        layingSection.ElementList(i).Element.MainType = "ZDX" Or
                        layingSection.ElementList(i).Element.MainType = "DD" Or
                        layingSection.ElementList(i).Element.MainType = "MVXL" Then

                        ' Elements of these four types must implement IHit2Element, or the casts
                        ' throw.
                        Dim lHit2 = CType(layingSection.ElementList(i).Element, IHit2Element)
                        Dim locHit2 = CType(locElement.Element, IHit2Element)
                        If Math.Abs(lHit2.Data.ShearbarDiameter - locHit2.Data.ShearbarDiameter) > 0.001 Then
                            differentSegment = True

                        End If
                    End If
                End If
                If differentSegment Then
                    ' When the reference element is FK, no new segment is opened; the
                    ' differing element joins the current segment and becomes the new reference.
                    If locElement.Element.MainType <> "FK" Then
                        locElement = layingSection.ElementList(i)
                        ' Because xEndSegment is updated only after this branch, the closed
                        ' segment ends at the previous element's xEnd.
                        locSegment.xEnd = xEndSegment
                        locSegment = New LayingSectionSegment
                        locSegment.xStart = layingSection.ElementList(i).xStart
                        locSegment.ElementList.Add(layingSection.ElementList(i))
                        locSegmentList.Add(locSegment)
                    Else
                        locElement = layingSection.ElementList(i)
                        locSegment.ElementList.Add(layingSection.ElementList(i))
                    End If

                Else
                    locSegment.ElementList.Add(layingSection.ElementList(i))
                End If
                xEndSegment = layingSection.ElementList(i).xEnd

            End If
        Next
        ' Closes the last open segment, which the loop itself never closes.
        locSegment.xEnd = xEndSegment
    End Sub
    Private Sub AnalysisSegments(ByVal layingSection As [Contract].ILayingSection)
        ' Index 0 is read without a check, so the section needs at least one sub laying section
        ' with at least one strategy.
        If TypeOf (layingSection.SubLayingSectionList(0).LayingStrategyList(0)) Is InFillsCornerHIT2Strategy Then Exit Sub
        CType(layingSection.Token, LayingSectionSegmentListToken).ForEach(Sub(n)
                                                                              If n.ElementList.Count > 0 Then

                                                                                  ' Only segments whose first element is a HIT2
                                                                                  ' element are analysed. Analyze may remove elements,
                                                                                  ' which the emptiness check below then detects, even
                                                                                  ' though the segment had elements on entry.
                                                                                  If TypeOf (n.ElementList(0)) Is ISelectableHitElement(Of IHit2Element) Then
                                                                                      Me.analysisSegmentHIT2.Analyze(layingSection, n)
                                                                                  End If
                                                                                  If n.ElementList Is Nothing OrElse n.ElementList.Count = 0 Then
                                                                                      ' Finds the sub laying section whose xStart and xEnd
                                                                                      ' both match the segment's within 0.0001.
                                                                                      Dim sLS = layingSection.SubLayingSectionList.Where(Function(m) Math.Abs(n.xStart - m.xStart) < 0.0001 And Math.Abs(n.xEnd - m.xEnd) < 0.0001).FirstOrDefault
                                                                                      If Not sLS Is Nothing Then
                                                                                          ' The casts assume both statuses are SelectionStatus
                                                                                          ' instances, as SubLayingSection's constructor
                                                                                          ' creates.
                                                                                          CType(sLS.Status, SelectionStatus).SetOK(False)
                                                                                          CType(layingSection.Status, SelectionStatus).SetOK(False)
                                                                                      End If
                                                                                  End If
                                                                              End If

                                                                          End Sub)
        Dim locLayingSection = CType(layingSection, LayingSection)
        ' A single empty segment clears the whole section's element and sum lists instead of
        ' rebuilding the sum list.
        If (CType(layingSection.Token, LayingSectionSegmentListToken).Where(Function(n) n.ElementList.Count = 0).Any) Then
            locLayingSection.ElementList.Clear()

            locLayingSection.SumElementList.Clear()
        Else
            locLayingSection.CreateSumList()
        End If
    End Sub
End Class
