' Builds the element list for one interval of a bearing by first asking a core object for a
' partial element arrangement and, when that yields no list, falling back to the inherited
' interval strategy. The constructor passes the shared interval arguments to the base. It passes
' the same arguments to the core, plus the edge, laying-section and direction settings. The core
' must produce its FEM parts lists and then its geometry parts lists before it can create the
' element list.
Imports System
Imports System.Math

Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports FentaVan.Extensions

Public Class FemHIT2AbsMaxIntervalMVPartialElementArrangementLayingSectionStrategy
    Inherits FemHIT2AbsMaxIntervalMVLayingSectionStrategy

    Private _Core As FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategyCore
    Public Sub New(ByVal serviceContainer As System.IServiceProvider, ByVal femBearing As FemBearing, ByVal sync As GeoFEMSynchronization, ByVal intervalStart As Double, ByVal intervalLength As Double, _
                   ByVal filters As System.Collections.Generic.IList(Of String), ByVal isLeftFreeEdge As Boolean, ByVal isRightFreeEdge As Boolean, ByVal layingSection As ILayingSection, ByVal isReverseDirection As Boolean)
        MyBase.New(serviceContainer, femBearing, sync, intervalStart, intervalLength, filters)
        _Core = New FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategyCore(serviceContainer, femBearing, sync, intervalStart, intervalLength, filters _
                                                                                      , isLeftFreeEdge, isRightFreeEdge, layingSection, isReverseDirection)

    End Sub

    ''' <summary>
    ''' m_ElementList is reset first so that a Nothing after the partial attempt signals failure and
    ''' triggers the base arrangement, rather than a list left over from an earlier call.
    ''' </summary>
    Protected Overrides Sub CreateElementList()
        m_ElementList = Nothing

        'Basis: FemHIT2AbsMaxIntervalMVLayingSectionStrategy

        '1. Try to use partial element arrangement
        Me.CreateElementListWithPartialElementArrangement()

        '2. If partial element arrangement fails: mvHit2Arrangement
        If m_ElementList Is Nothing Then
            MyBase.CreateElementList()
        End If

    End Sub

    Private Sub CreateElementListWithPartialElementArrangement()

        Dim vc As sellaVia.Common.IViewController = Me.m_serviceContainer.GetService(Of IViewController)()
        m_Pos = CType(vc.Model, HitPosition)

        Dim hHit As Double = CType(m_Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry).hHIT(Linear.mm)

        Dim firePolygon As String = String.Empty
        Dim fireProtection As EFireProtection = m_Pos.GeneralStatements.FireProtection
        Dim startColumn As Case2SlabGeometrie
        Dim nh As Integer
        startColumn = CType(Me.m_Pos.Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
        Dim noseColumn As NoseGeometry
        noseColumn = CType(Me.m_Pos.Geometry.GetComponent(Of NoseGeometry), NoseGeometry)
        If noseColumn IsNot Nothing Then
            nh = CInt(noseColumn.nh(Linear.cm))
        End If

        _Core.CreateFemPartsLists()

        ' No FEM parts means no partial arrangement is possible; leaving m_ElementList as Nothing
        ' sends CreateElementList to the base fallback.
        If _Core.FemPartsLists.Count = 0 Then
            Exit Sub
        Else
            _Core.CreateGeoPartsLists()
            m_ElementList = _Core.CreateElementListPartialArrangement(BearingProperties)
        End If

    End Sub

End Class
