' Places HIT elements for transport anchors along two directions. GenerateMultiPieceBearing runs
' the X pass and then the Y pass; the X pass creates m_Elements and the Y pass appends to it, so
' their order matters. Success needs both passes to find an element for every anchor part. Each
' pass also keeps its own list in m_ElementsX or m_ElementsY.
Imports SellaVia.Measurement
Imports SellaVia.Common
Imports HIT.Project
Imports HIT.Contract
Imports FentaVan.Extensions

#Region "TA"
Public Class TALayingSectionStrategy_Case4
    Inherits TALayingSectionStrategy_Base

    Protected m_IsSuccessfulX As Boolean
    Protected m_IsSuccessfulY As Boolean

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Protected Overrides Sub GenerateMultiPieceBearing()
        m_IsSuccessful = False

        GenerateMultiPieceBearingX()
        GenerateMultiPieceBearingY()
        m_IsSuccessful = m_IsSuccessfulX And m_IsSuccessfulY
    End Sub

    Protected Overridable Sub GenerateMultiPieceBearingX()
        m_IsSuccessfulX = False
        Dim view = m_serviceContainer.GetService(Of IViewController)()
        Dim Pos = DirectCast(view.Model, HitPosition)
        Dim geoHITmm = CType(Pos.Geometry.GetComponentObject(Of hHitGeometry)(), hHitGeometry).hHIT(Linear.mm)
        Dim hit2DataArge = New HIT2DataArguments(geoHITmm, 0, Pos.GeneralStatements.InsulatingWidth, 1,
            Me.BearingProperties, Pos.GeneralStatements.MaximumUtilization, Direction, False)

        ' One database query per anchor part; the shared arguments get a fresh TAForces carrying
        ' only the part's name, and m_staticForce ends up holding the last part's forces.
        Dim cnt As Integer = Pos.SpecialElements.TransportAnchors.XTransportAnchorParts.Count
        Dim contDB = m_serviceContainer.GetService(Of IHitDataBase)()
        Dim SelectableHitElements As List(Of ISelectableHitElement) = New List(Of ISelectableHitElement)()
        Dim margin As Double = 0
        For i As Integer = 0 To cnt - 1
            Dim TransportBearingStaticForces As TAForces = New TAForces()
            m_staticForce = TransportBearingStaticForces
            TransportBearingStaticForces.Name = Pos.SpecialElements.TransportAnchors.XTransportAnchorParts(i).Name
            hit2DataArge.set_StaticForces = TransportBearingStaticForces
            Dim retHt = contDB.GetSelectableElement(hit2DataArge)
            If retHt IsNot Nothing Then
                If retHt.Element IsNot Nothing Then
                    ' Cloned so positions are set on a copy rather than on the element the
                    ' database returned.
                    Dim dupl As ISelectableHitElement = CType(DirectCast(retHt, ICloneable).Clone(), ISelectableHitElement)
                    ' Margins accumulate, and each element is centred on the running total.
                    ' Example: margins 300 and 500 with element length 200 give 200..400 and
                    ' 700..900.
                    margin += Pos.SpecialElements.TransportAnchors.XTransportAnchorParts(i).Margin(Linear.mm)
                    dupl.xStart = (margin - retHt.Element.Length / 2)
                    dupl.xEnd = margin + retHt.Element.Length / 2
                    SelectableHitElements.Add(dupl)
                End If
            End If
        Next

        m_Elements = New List(Of ISelectableHitElement)(SelectableHitElements)
        ' True only when every part got an element; with no X parts it is True.
        m_IsSuccessfulX = SelectableHitElements.Count = cnt
        m_ElementsX = SelectableHitElements
    End Sub

    Protected Overridable Sub GenerateMultiPieceBearingY()
        m_IsSuccessfulY = False
        Dim view As SellaVia.Common.IViewController = m_serviceContainer.GetService(Of IViewController)()
        Dim Pos As HitPosition = DirectCast(view.Model, HitPosition)
        Dim geoHITmm As Double = CType(Pos.Geometry.GetComponentObject(Of hHitGeometry)(), hHitGeometry).hHIT(Linear.mm)
        Dim hit2DataArge As HIT2DataArguments = New HIT2DataArguments(geoHITmm, 0, Pos.GeneralStatements.InsulatingWidth, 1,
            Me.BearingProperties, Pos.GeneralStatements.MaximumUtilization, Direction, False)

        Dim cnt As Integer = Pos.SpecialElements.TransportAnchors.YTransportAnchorParts.Count
        Dim contDB = m_serviceContainer.GetService(Of IHitDataBase)()
        Dim SelectableHitElements As List(Of ISelectableHitElement) = New List(Of ISelectableHitElement)()
        Dim margin As Double = 0
        For i As Integer = 0 To cnt - 1
            Dim TransportBearingStaticForces As TAForces = New TAForces()
            m_staticForce = TransportBearingStaticForces
            TransportBearingStaticForces.Name = Pos.SpecialElements.TransportAnchors.YTransportAnchorParts(i).Name
            hit2DataArge.set_StaticForces = TransportBearingStaticForces
            Dim retHt = contDB.GetSelectableElement(hit2DataArge)
            If Not (retHt Is Nothing) Then
                If Not (retHt.Element Is Nothing) Then
                    Dim dupl As ISelectableHitElement = CType(DirectCast(retHt, ICloneable).Clone(), ISelectableHitElement)
                    margin += Pos.SpecialElements.TransportAnchors.YTransportAnchorParts(i).Margin(Linear.mm)
                    dupl.xStart = (margin - retHt.Element.Length / 2)
                    dupl.xEnd = (margin + retHt.Element.Length / 2)
                    SelectableHitElements.Add(dupl)
                End If
            End If
        Next

        ' Appends to the list the X pass created, so this must run after it; Y positions are
        ' accumulated from 0 independently of X.
        m_Elements.AddRange(SelectableHitElements)
        m_IsSuccessfulY = SelectableHitElements.Count = cnt
        m_ElementsY = SelectableHitElements
    End Sub
End Class
#End Region
