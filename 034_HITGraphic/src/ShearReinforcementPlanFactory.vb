' Chooses and prepares the plan graphic for an element's shear reinforcement bars.
' GetShearReinforcement first rejects elements that still carry the old list format. It then takes
' the first foam item and the first bar list found among the element's items. GetPlanGraphic picks
' a plan class from the element's main type, and Init receives both items. Nothing is returned
' when the list is missing or empty or no plan class fits.
Imports SellaVia.ViewGraphic
Imports HIT.Contract

Public Module ShearReinforcementPlanFactory
    Function GetShearReinforcement(element As IGraphicElement, viewPort As SellaVia.ViewGraphic.vp_Viewport) As vp_PartPicture
        If ContainsOldShearReinforcementList(element) Then
            Throw New NotSupportedException("Alte Datenhaltung von Hit-Querkraftstäben sollte nicht mehr unterstützt werden.")
        End If

        Dim poly = GetSpecificItem(Of IPolystyrolFoam)(element)
        Dim sr = GetSpecificItem(Of IShearReinforcementList)(element)

        If Not ReferenceEquals(sr, Nothing) AndAlso sr.Count > 0 Then
            Dim planBase = GetPlanGraphic(element, viewPort)
            ' planBase is Nothing when no plan class fits the type, and it is returned as is.
            If Not ReferenceEquals(planBase, Nothing) Then planBase.Init(sr, poly)

            Return planBase
        End If

        Return Nothing
    End Function

    Private Function GetPlanGraphic(element As IGraphicElement, viewPort As SellaVia.ViewGraphic.vp_Viewport) As ShearReinforcementsPlanBase
        If Not ReferenceEquals(element.BaseInfo.Element, Nothing) Then

            ' IHit2Element is tested first, so an object implementing both interfaces follows the
            ' Hit2 rules; Hit2 main types outside the list below get the legacy plan.
            If GetType(Contract.IHit2Element).IsAssignableFrom(element.BaseInfo.Element.GetType) Then
                Dim [type] = CType(element.BaseInfo.Element, IHit2Element).MainType

                Select Case [type]
                    Case "MVX", "ZVX", "ZDX", "DDL", "DVL"
                        Return New ShearReinforcementPlanHit2(viewPort)
                    Case Else
                        Return New ShearReinforcementPlanHit2Legacy(viewPort)
                End Select
            ElseIf GetType(IHTElement).IsAssignableFrom(element.BaseInfo.Element.GetType) Then
                Dim [type] = CType(element.BaseInfo.Element, IHTElement).MainType

                ' Only main type HT gets a plan; other IHTElement types fall through to Nothing.
                If [type] = "HT" Then
                    Return New ShearReinforcementPlanHit2(viewPort)
                End If
            End If
        End If

        Return Nothing
    End Function

    Function ContainsOldShearReinforcementList(element As IGraphicElement) As Boolean
        Dim oldSr = GetSpecificItem(Of Contract.Old.IShearReinforcements)(element)

        Return Not ReferenceEquals(oldSr, Nothing)
    End Function

    Private Function GetSpecificItem(Of T)(element As IGraphicElement) As T
        ' Returns the first item of type T in index order, or Nothing when none matches.
        For i = 0 To element.Items.Count - 1
            If TypeOf element.Items(i) Is T Then
                Return CType(element.Items(i), T)
            End If
        Next

        Return Nothing
    End Function

End Module
