Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.Measurement.Linear
Imports FentaVan.Extensions

''' <summary>
''' Case 1.1: single elements taken from the entered M/V loads. One section holds one 1000 mm
''' element; the geometry's Count is the number of such elements in the totals.
''' </summary>
Public Class Case1_1HIT2Selection
    Inherits CaseHIT2SelectionBase
    Implements ICaseSelection

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Function GetLayingSelectionList() As List(Of ILayingSection) Implements ICaseSelection.GetLayingSelectionList
        Dim Pos = DirectCast(m_ServiceProvider.GetService(Of IViewController)().Model, HitPosition)
        Dim geo As Case1Dot1SlabGeometrie = Pos.Geometry.GetComponent(Of Case1Dot1SlabGeometrie)()
        Dim bearing As HitBearingBase = Pos.Bearing.GetComponent(Of HitBearingBase)()

        Dim section As New LayingSection(m_ServiceProvider, "x", New PointF(0, 0), New PointF(1000, 0), geo.Count)
        Dim strategy As New MVHit2LayingSectionStrategy(m_ServiceProvider)
        strategy.BearingProperties = New BearingProperties(bearing.HeightOffsetParallelToX.OffsetType, bearing.HeightOffsetParallelToX.Width(mm), geo.nomC(mm))
        section.SubLayingSectionList(0).LayingStrategyList.Add(strategy)
        section.Start()

        m_LayingSelectionList = New List(Of ILayingSection) From {section}
        Return m_LayingSelectionList
    End Function

    ''' <summary>
    ''' Case 1.1 applies no pre-camber.
    ''' </summary>
    Public Function GetPreCamber() As Double Implements ICaseSelection.GetPreCamber
        Return 0
    End Function
End Class
