Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.Measurement.Linear
Imports FentaVan.Extensions

''' <summary>
''' Case 1.2: a slab edge of width B laid from the entered M/V loads with the standard lengths
''' (1000/500/250, infills) of the cutting optimization.
''' </summary>
Public Class Case1_2HIT2Selection
    Inherits CaseHIT2SelectionBase
    Implements ICaseSelection

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Reads the current position from the view controller's model, so that model must be a
    ''' HitPosition holding a Case1Dot2SlabGeometrie and a HitBearingBase component.
    ''' </summary>
    Public Function GetLayingSelectionList() As List(Of ILayingSection) Implements ICaseSelection.GetLayingSelectionList
        Dim Pos = DirectCast(m_ServiceProvider.GetService(Of IViewController)().Model, HitPosition)
        Dim geo As Case1Dot2SlabGeometrie = Pos.Geometry.GetComponent(Of Case1Dot2SlabGeometrie)()
        Dim bearing As HitBearingBase = Pos.Bearing.GetComponent(Of HitBearingBase)()

        ' The section runs along x from 0 to the slab width B in mm, cast to Single; unlike cases
        ' 1.1 and 1.3, it passes no count, so B itself is the laid length.
        Dim section As New LayingSection(m_ServiceProvider, "x", New PointF(0, 0), New PointF(CSng(geo.B(mm)), 0))
        Dim strategy As New MVHit2DefaultLengthLayingSectionStrategy(m_ServiceProvider)
        ' The bearing properties are the x-parallel height offset type, its width in mm and the
        ' nominal cover in mm.
        strategy.BearingProperties = New BearingProperties(bearing.HeightOffsetParallelToX.OffsetType, bearing.HeightOffsetParallelToX.Width(mm), geo.nomC(mm))
        section.SubLayingSectionList(0).LayingStrategyList.Add(strategy)
        ' Start is called only after the strategy is added to the first sub-section's strategy
        ' list.
        section.Start()

        ' The list is kept in the base class field as well as returned.
        m_LayingSelectionList = New List(Of ILayingSection) From {section}
        Return m_LayingSelectionList
    End Function

    ''' <summary>
    ''' Case 1.2 applies no pre-camber.
    ''' </summary>
    Public Function GetPreCamber() As Double Implements ICaseSelection.GetPreCamber
        Return 0
    End Function
End Class
