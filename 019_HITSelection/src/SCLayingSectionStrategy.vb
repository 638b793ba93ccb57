' Selects a single HIT element for a section load case by copying the position's section moments
' and shear into an SCForces object and querying the element database once. GetElementList
' rebuilds on every call, so its result and IsSuccessful reflect the current view model and the
' BearingProperties and Direction set beforehand.
Imports SellaVia.FEM
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Contract.Sc
Imports FentaVan.Extensions
Public Class SCLayingSectionStrategy
    Implements ILayingSectionStrategy

    Protected m_IsSuccessful As Boolean

    Public ReadOnly Property IsSuccessful As Boolean
        Get
            Return m_IsSuccessful
        End Get
    End Property

    Protected m_serviceContainer As IServiceProvider

    Public Property Direction As String Implements ILayingSectionStrategy.Direction

    Sub New(serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer
    End Sub

    Protected m_staticForce As IStaticForces
    Public ReadOnly Property StaticForces As IStaticForces Implements ILayingSectionStrategy.StaticForces
        Get
            Return m_staticForce
        End Get
    End Property

    Public Property BearingProperties As IBearingProperties Implements ILayingSectionStrategy.BearingProperties

    Protected m_Elements As List(Of ISelectableHitElement)
    Public Function GetElementList() As List(Of ISelectableHitElement) Implements ILayingSectionStrategy.GetElementList
        CreateElementList()
        Return m_Elements
    End Function

    Protected Overridable Sub CreateElementList()
        m_Elements = Nothing
        m_IsSuccessful = False
        Dim contDB = m_serviceContainer.GetService(Of IHitDataBase)()
        Dim view = m_serviceContainer.GetService(Of IViewController)()
        Dim Pos As HitPosition
        Dim GeoHITmm As Double
        Pos = DirectCast(view.Model, HitPosition)
        GeoHITmm = CType(Pos.Geometry.GetComponentObject(Of hHitGeometry)(), hHitGeometry).hHIT(Linear.mm)
        ' Only the section forces attached below drive the query; StaticForces exposes the same
        ' SCForces object afterwards.
        Dim hit2DataArge As New HIT2DataArguments(GeoHITmm, 0, Pos.GeneralStatements.InsulatingWidth, 1, BearingProperties, Pos.GeneralStatements.MaximumUtilization, Direction, False)
        Dim m_SCStaticForces1 As New SCForces
        m_staticForce = m_SCStaticForces1
        With CType(Pos.Loads.GetComponent(Of LoadsSc)(), LoadsSc)
            m_SCStaticForces1.Section = .Section
            m_SCStaticForces1.maxMEd.Value(PointMoment.kNm) = .maxMed(PointMoment.kNm)
            m_SCStaticForces1.minMEd.Value(PointMoment.kNm) = .minMed(PointMoment.kNm)
            m_SCStaticForces1.maxVEd.Value(Pointload.kN) = .maxVed(Pointload.kN)
        End With
        hit2DataArge.set_StaticForces = m_SCStaticForces1
        Dim HT_1000 = contDB.GetSelectableElement(hit2DataArge)
        m_Elements = New List(Of ISelectableHitElement)
        If Not HT_1000 Is Nothing Then
            m_Elements.Add(HT_1000)
            ' A found element gets xEnd 250 while xStart is left as returned. Without a match the
            ' list is empty, not Nothing, and IsSuccessful is False.
            m_Elements(0).xEnd = 250
        End If
        m_IsSuccessful = (m_Elements.Count > 0)
    End Sub

End Class
