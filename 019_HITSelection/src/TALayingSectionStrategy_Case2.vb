' Places one element for each X transport anchor part. For each part it queries the database with
' a fresh TAForces named after the part, clones the result and centres it on a running position
' built from the parts' margins. Generation counts as successful only when every part produced an
' element. ElementsX refers to the same list as m_Elements.
Imports Hit.Contract
Imports HIT.Project

Imports FentaVan.Extensions
Public Class TALayingSectionStrategy_Case2
    Inherits TALayingSectionStrategy_Base

    Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Protected Overrides Sub GenerateMultiPieceBearing()
        m_IsSuccessful = False
        Dim controller = m_serviceContainer.GetService(Of SellaVia.Common.IViewController)()
        Dim locPosition = CType(controller.Model, HitPosition)

        Dim lhit = (locPosition.Geometry.GetComponentObject(Of HIT.Project.hHitGeometry)).hHIT(SellaVia.Measurement.Linear.mm)
        ' One argument object is reused for every anchor; only its static forces are replaced in
        ' each pass.
        Dim Arg = New HIT2DataArguments(lhit, 0.0, locPosition.GeneralStatements.InsulatingWidth, 1.0,
                                       BearingProperties, locPosition.GeneralStatements.MaximumUtilization,
                                       Direction, False)
        Dim NumberAnchors = locPosition.SpecialElements.TransportAnchors.XTransportAnchorParts.Count
        Dim db As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)()
        m_Elements = New List(Of ISelectableHitElement)
        Dim locMargin As Double = 0.0
        For j As Integer = 0 To NumberAnchors - 1
            Dim forces_current As New TAForces
            m_staticForce = forces_current
            forces_current.Name = locPosition.SpecialElements.TransportAnchors.XTransportAnchorParts(j).Name
            Arg.set_StaticForces = forces_current
            Dim cur_element As ISelectableHitElement = db.GetSelectableElement(Arg)
            ' A part without an element is skipped, and its margin is not added to the running
            ' position.
            If Not cur_element Is Nothing AndAlso Not cur_element.Element Is Nothing Then
                Dim cur_clone As ISelectableHitElement = cur_element.Clone
                'x-Bereich festlegen.
                locMargin += locPosition.SpecialElements.TransportAnchors.XTransportAnchorParts(j).Margin(SellaVia.Measurement.Linear.mm)
                ' Each margin adds to the previous centre. With margins 500 and 1200 and element
                ' length 400, the first clone spans 300 to 700 and the second spans 1500 to 1900.
                cur_clone.xStart = locMargin - cur_element.Element.Length / 2
                cur_clone.xEnd = locMargin + cur_element.Element.Length / 2

                m_Elements.Add(cur_clone)
            End If

        Next
        ' Shares the reference, so later additions to m_Elements also appear in ElementsX.
        m_ElementsX = m_Elements
        ' Any skipped part makes the counts differ, so the result is False.
        m_IsSuccessful = (m_Elements.Count = NumberAnchors)

    End Sub

End Class
