' Builds the element list for a FEM laying-section strategy, first through a partial element
' arrangement computed by a core object and otherwise through the inherited routine. Both
' constructors hand the core the FEM range from zero to the full FEM length, the free-edge flags,
' the laying section and the direction. The core must then build FEM parts lists, receive this
' strategy's HTElements, build geo parts lists and finally produce the list from
' BearingProperties.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Data.GeoData
Imports SellaVia.FEM
Imports SellaVia.Math
Imports HIT.Project
Imports System.Windows


Public Class FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategy
    Inherits FemHIT2AbsMaxMVLayingSectionStrategy

    ''' <summary>
    ''' Holds the partial-arrangement logic; each constructor creates it.
    ''' </summary>
    Private _Core As FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategyCore

#Region "Ctor"
    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal femBearing As FemBearing,
                   ByVal sync As GeoFEMSynchronization, ByVal isLeftFreeEdge As Boolean, ByVal isRightFreeEdge As Boolean,
                   ByVal layingSection As Contract.ILayingSection, ByVal isReverseDirection As Boolean)
        MyBase.New(serviceContainer, femBearing, sync)
        ' Without filters the core is given Nothing, spanning the whole FEM from 0 to
        ' sync.Fem.length.
        _Core = New FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategyCore(serviceContainer, femBearing, sync, 0, sync.Fem.length, Nothing, isLeftFreeEdge, isRightFreeEdge, layingSection, isReverseDirection)
    End Sub

    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal femBearing As FemBearing,
                   ByVal sync As GeoFEMSynchronization, ByVal filters As IList(Of String), ByVal isLeftFreeEdge As Boolean, ByVal isRightFreeEdge As Boolean,
                   ByVal layingSection As Contract.ILayingSection, ByVal isReverseDirection As Boolean)
        MyBase.New(serviceContainer, femBearing, sync, filters)
        _Core = New FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategyCore(serviceContainer, femBearing, sync,
                                                                                      0, sync.Fem.length, filters, isLeftFreeEdge, isRightFreeEdge, layingSection, isReverseDirection)
    End Sub

#End Region

#Region "Neue Version"
    Protected Overrides Sub CreateElementList()
        ' Cleared so that Nothing afterwards means no partial arrangement was produced, which
        ' selects the base-class list.
        m_ElementList = Nothing
        CreateElementListWithPartialElementArrangement()
        If m_ElementList Is Nothing Then
            MyBase.CreateElementList()
        End If
    End Sub

#End Region


    Private Sub CreateElementListWithPartialElementArrangement()
        Dim controller = m_serviceContainer.GetService(Of IViewController)()
        ' DirectCast throws if the controller's model is not a HitPosition; m_Pos is stored on the
        ' strategy as a side effect.
        m_Pos = DirectCast(controller.Model, HitPosition)
        Dim hitGeo = DirectCast(m_Pos.Geometry.GetComponent(Of hHitGeometry)(), hHitGeometry)
        Dim currentHit = hitGeo.hHIT(SellaVia.Measurement.Linear.mm)
        Dim currentInstallationType = String.Empty
        Dim currentFireProtection = m_Pos.GeneralStatements.FireProtection
        Dim radialEdzGeometry = DirectCast(m_Pos.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)
        Dim noseGeometry = DirectCast(m_Pos.Geometry.GetComponent(Of NoseGeometry)(), NoseGeometry)
        If noseGeometry IsNot Nothing Then
            Dim nh = CInt(noseGeometry.nh(SellaVia.Measurement.Linear.cm))
        End If
        _Core.CreateFemPartsLists()
        ' With no FEM parts, m_ElementList stays Nothing and the caller falls back to the base
        ' routine.
        If Not _Core.FemPartsLists.Count = 0 Then
            'Die (nur für den Fall BearingCase relevanten HTElemente müssen von aussen bereit gestellt werden
            _Core.HTElements = Me.HTElements
            _Core.CreateGeoPartsLists()
            ' A Nothing result here also leads to the base-class fallback.
            m_ElementList = _Core.CreateElementListPartialArrangement(BearingProperties)
        End If

    End Sub
End Class
