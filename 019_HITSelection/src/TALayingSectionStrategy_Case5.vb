' Generates the Y-direction anchors in the same way as the X pass. For each Y transport anchor
' part it queries the database with a named TAForces and centres a clone on a running position.
' That position starts at the slab's Lky in millimetres instead of 0. Results are appended to
' m_Elements and also kept on their own as m_ElementsY, and the success flag compares their count
' with the number of Y parts.
Imports Hit.Contract
Imports HIT.Project
Imports FentaVan.Extensions

Public Class TALayingSectionStrategy_Case5
    Inherits TALayingSectionStrategy_Case4

    Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Protected Overrides Sub GenerateMultiPieceBearingY()
        m_IsSuccessfulY = False
        Dim controller = m_serviceContainer.GetService(Of SellaVia.Common.IViewController)()
        Dim locPosition = CType(controller.Model, HitPosition)
        ' The position's geometry must hold a Case5SlabGeometrie component for Lky to be read.
        Dim locSlab = CType(locPosition.Geometry.GetComponent(Of HIT.Project.Case5SlabGeometrie), Case5SlabGeometrie)
        Dim lhit = (locPosition.Geometry.GetComponentObject(Of HIT.Project.hHitGeometry)).hHIT(SellaVia.Measurement.Linear.mm)
        Dim Arg = New HIT2DataArguments(lhit, 0.0, locPosition.GeneralStatements.InsulatingWidth, 1.0,
                                       BearingProperties, locPosition.GeneralStatements.MaximumUtilization,
                                       Direction, False)

        Dim NumberAnchors = locPosition.SpecialElements.TransportAnchors.YTransportAnchorParts.Count
        Dim db As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)()
        Dim yList = New List(Of ISelectableHitElement)
        ' Y positions are offset by Lky, e.g. Lky = 2000 and a first margin of 300 centre the
        ' first element at 2300.
        Dim locMargin As Double = locSlab.Lky(SellaVia.Measurement.Linear.mm)
        For j As Integer = 0 To NumberAnchors - 1
            Dim forces_current As New TAForces
            m_staticForce = forces_current
            forces_current.Name = locPosition.SpecialElements.TransportAnchors.YTransportAnchorParts(j).Name
            Arg.set_StaticForces = forces_current
            Dim cur_element As ISelectableHitElement = db.GetSelectableElement(Arg)
            ' A part without an element is skipped, and its margin is not added, so later elements
            ' shift back by that amount.
            If Not cur_element Is Nothing AndAlso Not cur_element.Element Is Nothing Then
                Dim cur_clone As ISelectableHitElement = cur_element.Clone
                'x-Bereich festlegen.
                locMargin += locPosition.SpecialElements.TransportAnchors.YTransportAnchorParts(j).Margin(SellaVia.Measurement.Linear.mm)
                cur_clone.xStart = locMargin - cur_element.Element.Length / 2
                cur_clone.xEnd = locMargin + cur_element.Element.Length / 2

                yList.Add(cur_clone)
            End If

        Next
        ' m_Elements must already exist here; the Y elements are appended after whatever it
        ' already holds.
        m_Elements.AddRange(yList)
        ' True only when every Y part produced an element.
        m_IsSuccessfulY = (yList.Count = NumberAnchors)
        m_ElementsY = yList
    End Sub
End Class
