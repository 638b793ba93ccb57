Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement.Linear
Imports FentaVan.Extensions

''' <summary>
''' Case 2: a slab supported along one edge, the x line at y = L from x = 0 to B. FEM bearings are
''' taken by index in the order of the supported x parts.
''' </summary>
Public Class Case2HIT2Selection
    Inherits CaseHIT2SelectionBase
    Implements ICaseSelection

    Private Const INFILL_MIN_LENGTH As Double = 40.0

    Protected Pos As HitPosition
    Protected Geo As Case2SlabGeometrie

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no FEM bearing, like the other cases.
    ''' </summary>
    Public Function GetLayingSelectionList() As List(Of ILayingSection) Implements ICaseSelection.GetLayingSelectionList
        If FemBearingList.GetInstance().Bearing.Count < 1 Then
            Return Nothing
        End If
        m_LayingSelectionList = New List(Of ILayingSection)
        Pos = DirectCast(m_ServiceProvider.GetService(Of IViewController)().Model, HitPosition)
        Geo = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)()

        CreateHTElements()
        CreateTAElements()

        Dim BearingData As HitBearingBase = Pos.Bearing.GetComponent(Of HitBearingBase)()
        If BearingData.Piece = BearingPieceType.OnePiece Then
            GenerateOnePieceBearing(BearingData)
        Else
            GenerateMultiPieceBearing(BearingData)
        End If
        Return m_LayingSelectionList
    End Function

    ''' <summary>
    ''' The largest pre-camber the laid HIT2 elements of the x line ask for, from the element's
    ''' design moment and the cantilever length L in m.
    ''' </summary>
    Public Overridable Function GetPreCamber() As Double Implements ICaseSelection.GetPreCamber
        Dim data = m_ServiceProvider.GetService(Of IHitDataBase)()
        Dim preCamber As Double = 0
        For Each section In m_LayingSelectionList.Where(Function(n) n.Direction = "x")
            For Each e In section.ElementList.OfType(Of ISelectableHitElement(Of IHit2Element))()
                preCamber = Math.Max(preCamber, data.GetPreCamper(e.Element, Geo.L(m), e.Element.M_to_utiliz_M))
            Next
        Next
        Return preCamber
    End Function

    ''' <summary>
    ''' One x section from NotchStart to B - NotchEnd on FEM bearing 0; the notches get infills
    ''' when infills between bearings are on.
    ''' </summary>
    Protected Sub GenerateOnePieceBearing(ByVal BearingData As HitBearingBase)
        Dim nLeft As Double = BearingData.NotchStart(mm)
        Dim nRight As Double = BearingData.NotchEnd(mm)
        If Pos.GeneralStatements.ArrangeInfillsBetweenBearings Then
            AddInfill(0, nLeft)
            AddInfill(Geo.B(mm) - nRight, Geo.B(mm))
        End If

        Dim ls As New LayingSection(m_ServiceProvider, "x", New PointF(CSng(nLeft), CSng(Geo.L(mm))), New PointF(CSng(Geo.B(mm) - nRight), CSng(Geo.L(mm))))
        Dim femBearing = FemBearingList.GetInstance.Bearing(0)
        ' As in Case3: the x offset is half the surplus of the FEM bearing over the laid length.
        Dim sync As New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd), New StartEndValue(femBearing.StartNode.X * 1000, femBearing.EndNode.X * 1000), New PointF(CSng((femBearing.l * 1000 - ls.Length) / 2), 0))
        Dim s As ILayingSectionStrategy
        If femBearing.l * 1000 > HitSelection.maxLengthOfPointSupport Then
            s = New FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategy(m_ServiceProvider, femBearing, sync, True, True, ls, False) With {.HTElements = m_HTElements}
        Else
            s = New FemHit2PointSupportStratgy(m_ServiceProvider, femBearing, sync) With {.HTElements = m_HTElements}
        End If
        s.BearingProperties = New BearingProperties(BearingData.HeightOffsetParallelToX.OffsetType, BearingData.HeightOffsetParallelToX.Width(mm), Geo.nomC(mm))
        ls.SubLayingSectionList(0).LayingStrategyList.Add(s)
        ls.Start()
        m_LayingSelectionList.Add(ls)
        PostCheckHTElements(ls)
    End Sub

    ''' <summary>
    ''' One x section per supported part on the next FEM bearing, then the HT and TA sections,
    ''' then infills in the gaps along 0 to B.
    ''' </summary>
    Protected Sub GenerateMultiPieceBearing(ByVal BearingData As HitBearingBase)
        Dim bearingIndex As Integer = -1
        Dim xSections As New List(Of ILayingSection)
        For i As Integer = 0 To BearingData.XBearingParts.Count - 1
            If BearingData.XBearingParts(i).Support = SupportType.Unsupported Then Continue For
            bearingIndex += 1
            Dim femBearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)
            Dim ls As New LayingSection(m_ServiceProvider, "x", New PointF(femBearing.StartNode.X * 1000, CSng(Geo.L(mm))), New PointF(femBearing.EndNode.X * 1000, CSng(Geo.L(mm))))
            Dim sync As New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd))
            Dim s As ILayingSectionStrategy
            If femBearing.l * 1000 > HitSelection.maxLengthOfPointSupport Then
                s = New FemHIT2AbsMaxMVLayingSectionStrategy(m_ServiceProvider, femBearing, sync)
            Else
                s = New FemHit2PointSupportStratgy(m_ServiceProvider, femBearing, sync)
            End If
            s.BearingProperties = New BearingProperties(BearingData.XBearingParts(i).HeightOffsetType, BearingData.XBearingParts(i).HeightOffsetWidth(mm), BearingData.XBearingParts(i).ConcreteCover(mm))
            ls.SubLayingSectionList(0).LayingStrategyList.Add(s)
            ls.Start()
            xSections.Add(ls)
        Next
        m_LayingSelectionList.AddRange(xSections)

        CreateHTLayingSections()
        CreateTALayingSections()

        If Pos.GeneralStatements.ArrangeInfillsBetweenBearings Then
            Dim gapStart As Double = 0
            For Each ls In xSections
                AddInfill(gapStart, ls.StartPoint.X)
                gapStart = ls.EndPoint.X
            Next
            AddInfill(gapStart, Geo.B(mm))
        End If
    End Sub

    ''' <summary>
    ''' Adds an infill section on the x line from xStart to xEnd; gaps of 40 mm or less stay
    ''' empty.
    ''' </summary>
    Private Sub AddInfill(ByVal xStart As Double, ByVal xEnd As Double)
        If xEnd - xStart <= INFILL_MIN_LENGTH Then Return
        Dim ls As New LayingSection(m_ServiceProvider, "x", New PointF(CSng(xStart), CSng(Geo.L(mm))), New PointF(CSng(xEnd), CSng(Geo.L(mm))))
        ls.SubLayingSectionList(0).LayingStrategyList.Add(New InFillsHIT2Strategy(m_ServiceProvider, ls.Length))
        ls.Start()
        m_LayingSelectionList.Add(ls)
    End Sub
End Class
