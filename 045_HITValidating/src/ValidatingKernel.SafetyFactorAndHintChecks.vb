' Validation checks for one position, covering load partial safety factors, calculation status,
' HIT2 element rules, Case5 bearing geometry and bearing height offsets. Each check takes an index
' into IDList to get its message id. It reads the shared locPosition and services from
' m_serviceContainer, and builds a ValidatingMessage only when its condition holds. Most checks
' then call RefreshMessageList with that message or with Nothing, so their id is reported on every
' run whether or not a problem exists. The range checks instead leave the work, including the
' limits, to ValidatingRange under a key such as "PSF".
Imports FentaVan.DataStateModel
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports SellaVia.Measurement
Imports FentaVan.Extensions
Imports HIT.Project
Imports SellaVia.Common.Extensions
Imports SellaVia.Common

Partial Friend Class ValidatingKernel
    Inherits ValidatingKernelBase

#Region "Lasten"
    ''' <summary>
    ''' The range check runs only when the loads carry a PartialSafetyFactor_PL component. Without
    ''' one, nothing is refreshed for this id, unlike the status checks below, which always refresh.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_PL_Cover(ByVal i As Integer)
        Dim component As PartialSafetyFactor_PL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_PL)()

        If component IsNot Nothing Then ValidatingRange(component.Cover, IDList(i), "PSF", My.Resources.ValueOfCoverDeadLoadPartialSafetyFactor)

    End Sub

    ''' <summary>
    ''' Same pattern as the cover check, applied to the balustrade factor of the same component.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_PL_Balustrade(ByVal i As Integer)
        Dim component As PartialSafetyFactor_PL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_PL)()

        If component IsNot Nothing Then ValidatingRange(component.Balustrade, IDList(i), "PSF", My.Resources.ValueOfBalustradeDeadLoadPartialSafetyFactor)

    End Sub

    ''' <summary>
    ''' Same pattern, applied to the live-load factor stored in pSlab.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_PL_pSlab(ByVal i As Integer)
        Dim component As PartialSafetyFactor_PL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_PL)()

        If component IsNot Nothing Then ValidatingRange(component.pSlab, IDList(i), "PSF", My.Resources.ValueOfLiveLoadPartialSafetyFactor)

    End Sub

    ''' <summary>
    ''' Same pattern, applied to the edge-moment factor mR.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_PL_mR(ByVal i As Integer)

        Dim component As PartialSafetyFactor_PL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_PL)()

        If component IsNot Nothing Then ValidatingRange(component.mR, IDList(i), "PSF", My.Resources.ValueOfEgdeMomentPartialSafetyFactor)

    End Sub

    ''' <summary>
    ''' Same pattern, applied to the factor for additional line loads.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_PL_ExLineLoads(ByVal i As Integer)

        Dim component As PartialSafetyFactor_PL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_PL)()

        If component IsNot Nothing Then ValidatingRange(component.ExLineLoads, IDList(i), "PSF", My.Resources.ValueOfAdditionalLineLoadPartialSafetyFactor)

    End Sub

    ''' <summary>
    ''' Uses the PartialSafetyFactor_SWE component and the key "MueSnow" rather than "PSF", so
    ''' ValidatingRange applies the limits registered for that key.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_SWE_MueSnow(ByVal i As Integer)

        Dim component As PartialSafetyFactor_SWE = locPosition.Loads.GetComponent(Of PartialSafetyFactor_SWE)()

        If component IsNot Nothing Then ValidatingRange(component.MueSnow, IDList(i), "MueSnow", My.Resources.ValueOfSnowLoadShapeFactor)

    End Sub

    Private Sub Check_PartialSafetyFactor_SWE_SaftyClass(ByVal i As Integer)

        Dim component As PartialSafetyFactor_SWE = locPosition.Loads.GetComponent(Of PartialSafetyFactor_SWE)()

        ' SaftyClass is converted with CInt so that the generic range check runs on Integer under
        ' the "SaftyClass" key.
        If component IsNot Nothing Then ValidatingRange(Of Integer)(CInt(component.SaftyClass), IDList(i), "SaftyClass", My.Resources.ValueOfSaftyClass)

    End Sub

#End Region

#Region "Systemstatus"


    ''' <summary>
    ''' A missing ICalculation service counts as stable, so no message is raised. The error status
    ''' is passed through GetStatus, whereas the next check uses its status directly.
    ''' </summary>
    Private Sub Check_SystemIsUnstable(ByVal i As Integer)

        Dim calculation = m_serviceContainer.GetService(Of ICalculation)()

        Dim id = IDList(i)

        Dim message As IValidatingMessage = Nothing

        If calculation IsNot Nothing AndAlso calculation.Status.IsSystemUnstable Then
            message = New ValidatingMessage(id.ToString, GetStatus(Status.Err_), My.Resources.TheSystemIsMovable)
        End If

        RefreshMessageList(message, id)

    End Sub

    ''' <summary>
    ''' Raises an input-needed message when the calculation status reports that no loads result;
    ''' without a calculation service the id is cleared.
    ''' </summary>
    Private Sub Check_HasNoLoadsResulting(ByVal i As Integer)
        Dim calculation = m_serviceContainer.GetService(Of ICalculation)()

        Dim id = IDList(i)

        Dim message As IValidatingMessage = Nothing

        If calculation IsNot Nothing AndAlso calculation.Status.HasNoLoadsResulting Then
            message = New ValidatingMessage(id.ToString, Status.InputNecessary_, My.Resources.TheSystemHasNoLoadsResulting)
        End If

        RefreshMessageList(message, id)
    End Sub
#End Region

#Region "HIT2"

    Private Sub Check_HIT2_LoadsMassVAndVasM_MinMax_M(ByVal i As Integer)

        Dim id = IDList(i)
        Dim message As IValidatingMessage = Nothing

        Dim loads As LoadsMassVAndVasM = locPosition.Loads.GetComponent(Of LoadsMassVAndVasM)()

        ' Both values are read in N·mm/mm. A difference below Double.Epsilon means max is not
        ' strictly greater than min. For example, max 5 and min 5 gives 0, and max 3 and min 5
        ' gives -2; both raise the error.
        If loads IsNot Nothing AndAlso (loads.maxM(LineMoment.Nmm_mm) - loads.minM(LineMoment.Nmm_mm) < Double.Epsilon) Then

            message = New ValidatingMessage(id.ToString, GetStatus(Status.Err_), String.Format(My.Resources.TheValueOf0MustBeGreaterThanTheValueOf1, "max mEd", "min mEd"))

        End If

        RefreshMessageList(message, id)

    End Sub

    Private Sub Check_HIT2_LoadsMassVAndVasM_MinMax_V(ByVal i As Integer)

        Dim id = IDList(i)
        Dim message As IValidatingMessage = Nothing

        Dim loads As LoadsMassVAndVasM = locPosition.Loads.GetComponent(Of LoadsMassVAndVasM)()

        ' Same strict max-over-min rule for the shear values, read in N/mm.
        If loads IsNot Nothing AndAlso (loads.maxV(Lineload.N_mm) - loads.minV(Lineload.N_mm) < Double.Epsilon) Then

            message = New ValidatingMessage(id.ToString, GetStatus(Status.Err_), String.Format(My.Resources.TheValueOf0MustBeGreaterThanTheValueOf1, "max vEd", "min vEd"))

        End If

        RefreshMessageList(message, id)

    End Sub

    Private Sub Check_HIT2_Effect_Ratio(ByVal i As Integer)

        ' The 0.15 only fills the placeholder in the message text. Whether the ratio passes is
        ' decided by each element's IsMedVedRatioSuccess.
        Dim effectsRatio As Double = 0.15

        Dim id = IDList(i)
        Dim message As IValidatingMessage = Nothing

        Dim hitSelection = m_serviceContainer.GetService(Of IHitSelection)()

        Dim ratioSuccess As Boolean = True

        If hitSelection IsNot Nothing AndAlso hitSelection.LayingSelectionList IsNot Nothing Then


            ' Every IHit2Element in every laying section must pass; other element types are
            ' skipped. An empty or missing list leaves ratioSuccess True, so no message is raised.
            ' Because of AndAlso, elements after the first failure are not queried.
            For Each layingSection In hitSelection.LayingSelectionList

                For Each element In layingSection.ElementList
                    Dim hit2Element = TryCast(element.Element, IHit2Element)

                    If hit2Element IsNot Nothing Then
                        ratioSuccess = ratioSuccess AndAlso hit2Element.IsMedVedRatioSuccess
                    End If

                Next

            Next

        End If

        If Not ratioSuccess Then

            message = New ValidatingMessage(id.ToString, Status.InputNecessary_, String.Format(My.Resources.HIT2_RatioOfMandV, "mEd", "vEd", effectsRatio))

        End If

        RefreshMessageList(message, id)

    End Sub

    Private Sub Check_HIT2_ElementOnTheHead(ByVal i As Integer)

        Dim id = IDList(i)
        Dim message As IValidatingMessage = Nothing

        Dim hitSelection = m_serviceContainer.GetService(Of IHitSelection)()

        Dim ElementOnTheHead = False
        If hitSelection IsNot Nothing Then

            ' Only entries that are both IHit2SumElements and IHit2Element are examined. The loop
            ' stops at the first one placed on its head, so any single such element raises the
            ' hint.
            For Each hit2Sum In hitSelection.PosElementList.OfType(Of IHit2SumElements)

                If TypeOf (hit2Sum) Is IHit2Element Then
                    ElementOnTheHead = hit2Sum.IsElementOnTheHead
                    If ElementOnTheHead Then Exit For
                End If

            Next
        End If

        If ElementOnTheHead Then

            message = New ValidatingMessage(id.ToString, Status.InputNecessary_, String.Format(My.Resources.OneOfTheTwoHITDDCornerElementsHasToBeInstalledUpsideDownToPreventBarCollision))

        End If

        RefreshMessageList(message, id)

    End Sub

    Private Sub Check_HIT2_NotAvailable_HINT(ByVal i As Integer)

        Dim id = IDList(i)
        Dim message As IValidatingMessage = Nothing

        Dim hitSelection = m_serviceContainer.GetService(Of IHitSelection)()
        Dim isHit2 As Boolean = False

        If hitSelection IsNot Nothing Then
            ' Any IHit2SumElements entry in the position's element list is enough to raise the
            ' hint. Later entries cannot reset the flag.
            For Each sumElement In hitSelection.PosElementList
                If TypeOf (sumElement) Is IHit2SumElements Then isHit2 = True
            Next
        End If

        If isHit2 Then
            message = New ValidatingMessage(id.ToString, Status.InputNecessary_, String.Format(My.Resources.HIT2NotAvailableHINT))
        End If


        RefreshMessageList(message, id)

    End Sub

    Private Sub Check_HIT2_NL_KOMO_INFO(ByVal i As Integer)
        Dim id = IDList(i)
        Dim message As IValidatingMessage = Nothing

        ' The info is given only for the "NL HIT2" design code and only when the geometry case is
        ' not "Case1_3".
        If locPosition.GeneralStatements.DesignCode = "NL HIT2" Then
            If locPosition.Geometry.GeometryCase <> "Case1_3" Then message = New ValidatingMessage(id.ToString, Status.Info_, My.Resources.TheComplianceWithGeometricalRequirementsOf)
        End If

        RefreshMessageList(message, id)
    End Sub

    ''' <summary>
    ''' Checks the continuous bearing length of Case5 in both directions. The x result goes to
    ''' IDList(i) and the y result to the next id, id + 1.
    ''' </summary>
    Private Sub Check_HIT2_CASE5_CONTINUOUS_BEARING_LENGTH(ByVal i As Integer)

        Dim id = IDList(i)

        Dim message As IValidatingMessage = Nothing

        Dim slabs = locPosition.Geometry.GetComponentObject(Of Case5SlabGeometrie)()
        If slabs IsNot Nothing Then

            Dim hitBearing = DirectCast(locPosition.Bearing.GetComponent(Of HitBearingCase5)(), HitBearingCase5)

            ' The minimum is the edge element length plus 250 mm. With both infill options set it
            ' is 50 mm more. For example, a 1000 mm edge element gives 1250 mm, or 1300 mm with
            ' infills.
            Dim minContinuousBearingLength As Linear = Linear.Create(hitBearing.EdgeElementLength(Linear.mm) + 250.0, Linear.mm)
            If locPosition.GeneralStatements.ArrangeInfillsBetweenBearings AndAlso locPosition.GeneralStatements.UseEdgeInfills Then minContinuousBearingLength.Value(Linear.mm) += 50.0

            ' Available length in x is B minus Lkx, the insulating width (converted with CInt and
            ' subtracted as millimetres) and NotchStart. For example, B 3000, Lkx 1500, insulation
            ' 80 and notch 0 give 1420, which passes against 1250.
            Dim lengthContinuousBearing As Double = slabs.B(Linear.mm) - slabs.Lkx(Linear.mm) - CInt(locPosition.GeneralStatements.InsulatingWidth) - hitBearing.NotchStart(Linear.mm)
            If lengthContinuousBearing < minContinuousBearingLength.Value(Linear.mm) Then
                Dim textDirection = String.Format(My.Resources.ContinuousBearingLengthCase5Format, "x", minContinuousBearingLength.ToString(locAppMeasureUnit.MainLinearUnit, True))

                ' The 50 cm corner element suggestion is appended only for a 1000 mm edge element
                ' that falls short by at most 500 mm. For example, 900 against 1250 is at least
                ' 750, so the hint is added.
                If (Math.Abs(hitBearing.EdgeElementLength(Linear.mm) - 1000) < 0.001) AndAlso (lengthContinuousBearing >= minContinuousBearingLength.Value(Linear.mm) - 500) Then
                    textDirection = textDirection & " " & My.Resources.AlternativelyYouMayChoose50cmCornerElements

                End If
                message = New ValidatingMessage(id.ToString, Status.Err_, textDirection)

            End If

            ' The x result is refreshed before message is reset, so the y check starts without the
            ' x message.
            RefreshMessageList(message, id)
            message = Nothing


            ' The y direction uses L, Lky and NotchEnd in place of B, Lkx and NotchStart, with the
            ' same minimum.
            lengthContinuousBearing = slabs.L(Linear.mm) - slabs.Lky(Linear.mm) - CInt(locPosition.GeneralStatements.InsulatingWidth) - hitBearing.NotchEnd(Linear.mm)
            If lengthContinuousBearing < minContinuousBearingLength.Value(Linear.mm) Then
                Dim textDirection = String.Format(My.Resources.ContinuousBearingLengthCase5Format, "y", minContinuousBearingLength.ToString(locAppMeasureUnit.MainLinearUnit, True))
                If (Math.Abs(hitBearing.EdgeElementLength(Linear.mm) - 1000) < 0.001) AndAlso (lengthContinuousBearing >= minContinuousBearingLength.Value(Linear.mm) - 500) Then
                    textDirection = textDirection & " " & My.Resources.AlternativelyYouMayChoose50cmCornerElements

                End If

                ' The y message carries id + 1 so it is stored apart from the x message.
                message = New ValidatingMessage((id + 1).ToString, Status.Err_, textDirection)


            End If

            RefreshMessageList(message, id + 1)

        Else

            ' Without Case5 slab geometry, both direction ids are refreshed with Nothing.
            RefreshMessageList(Nothing, id)
            RefreshMessageList(Nothing, id + 1)
        End If

    End Sub

    Private Sub Check_HIT2_CASE5_CONCRETE_COVER_5(ByVal i As Integer)

        Dim id = IDList(i)

        Dim message As IValidatingMessage = Nothing

        Dim slabs = locPosition.Geometry.GetComponentObject(Of Case5SlabGeometrie)()
        If slabs IsNot Nothing Then
            ' The hint fires when nomC, read in cm, equals 5 within 0.0001.
            If Math.Abs(slabs.nomC(Linear.cm) - 5) <= 0.0001 Then

                message = New ValidatingMessage(id.ToString, Status.InputNecessary_, My.Resources.ConcreteCoverInTheCornerElementZoneCase5)

            End If

        End If

        RefreshMessageList(message, id)

    End Sub

    ''' <summary>
    ''' The checking logic lives in HitSelectionCase3Validation, which receives the id and error
    ''' status. Without a laying selection, the id is refreshed with Nothing.
    ''' </summary>
    Private Sub Check_HIT_SELECTION_CASE3_Y(ByVal i As Integer)

        Dim validation As New HitSelectionCase3Validation(locPosition, m_serviceContainer) With {.IdError = IDList(i), .StatusType = GetStatus(Status.Err_)}

        Dim hitSelection = m_serviceContainer.GetService(Of IHitSelection)()

        If hitSelection IsNot Nothing AndAlso hitSelection.LayingSelectionList IsNot Nothing Then
            RefreshMessageList(validation.GetMessage(hitSelection.LayingSelectionList), validation.IdError)
        Else
            RefreshMessageList(Nothing, validation.IdError)
        End If

    End Sub


    ''' <summary>
    ''' A warning is raised whenever the Statisfy1_3Vrd flag is switched off, whatever the geometry
    ''' or elements.
    ''' </summary>
    Private Sub Check_EN_1992_1_WARNING(ByVal i As Integer)
        Dim message As IValidatingMessage = Nothing
        If Not locPosition.GeneralStatements.Statisfy1_3Vrd Then
            message = New ValidatingMessage(IDList(i).ToString, GetStatus(Status.Warning_), My.Resources.TheProofOfLimitationOfTheConcreteStrutBearingCapacityAccordingToEN19921WasManuallyDisabled)
        End If
        RefreshMessageList(message, IDList(i))
    End Sub

    ''' <summary>
    ''' Sets the edge infill count each geometry case needs: 1 for Case4 and Case5, 2 for Case3.
    ''' Every other case stays NaN and skips the check.
    ''' </summary>
    Private Sub Check_HIT_SELECTION_EDGEINFILL(ByVal i As Integer)
        Dim maxEdgeInfills As Double = Double.NaN
        Select Case locPosition.Geometry.GeometryCase
            Case "Case4", "Case5"
                maxEdgeInfills = 1
            Case "Case3"
                maxEdgeInfills = 2
        End Select
        Dim message As IValidatingMessage = Nothing
        If Not Double.IsNaN(maxEdgeInfills) Then
            Dim hitBearing = DirectCast(locPosition.Bearing.GetComponent(Of HitBearingCase3), HitBearingCase3)
            Dim hitSelection = m_serviceContainer.GetService(Of IHitSelection)()
            ' The check applies only to a multipiece bearing with both infill options set. The
            ' HitBearingCase3 component is read for all three geometry cases.
            If hitSelection IsNot Nothing AndAlso hitSelection.LayingSelectionList IsNot Nothing AndAlso hitBearing.Piece = BearingPieceType.Multipiece AndAlso locPosition.GeneralStatements.ArrangeInfillsBetweenBearings AndAlso locPosition.GeneralStatements.UseEdgeInfills Then
                ' Counts IHit2CornerElement entries over all laying sections. An error is raised
                ' when fewer than required are present. For example, Case3 with one corner element
                ' gives 2 > 1, an error; with two there is none.
                Dim edgeInfiillNumber = hitSelection.LayingSelectionList.Sum(Function(section) section.ElementList.Where(Function(element) TypeOf element.Element Is IHit2CornerElement).Count)
                If maxEdgeInfills > edgeInfiillNumber Then
                    message = New ValidatingMessage(IDList(i).ToString, GetStatus(Status.Err_), My.Resources.EdgeInfillNotPossible)
                End If
            End If
        End If
        RefreshMessageList(message, IDList(i))
    End Sub

    ''' <summary>
    ''' Compares the checksum stored for the current design code with the provider's current
    ''' checksum and warns when they differ. With no provider, RefreshMessageList is not called for
    ''' this id.
    ''' </summary>
    Private Sub Check_DataBaseCheckSum_Warning(ByVal i As Integer)
        Dim checkSumProvider = m_serviceContainer.GetService(Of IHitDataBase)().CheckSumProvider
        If checkSumProvider IsNot Nothing Then
            Dim id = IDList(i)
            Dim message As IValidatingMessage = Nothing
            Dim chekcSum = checkSumProvider.CheckSums(locPosition.GeneralStatements.DesignCode)
            Dim actualCheckSum = checkSumProvider.CheckSum
            If Not String.Equals(chekcSum, actualCheckSum) Then
                message = New ValidatingMessage(id.ToString, Status.Warning_, My.Resources.CheckSumWarning)
            End If
            RefreshMessageList(message, id)
        End If
    End Sub

    Private Sub CHECK_ENDLESS_AND_CASE5_HINT(ByVal i As Integer)

        Dim id = IDList(i)
        Dim message As IValidatingMessage = Nothing

        ' And is not short-circuiting, so both conditions are evaluated. The hint fires for Case5
        ' combined with the Endless cutting optimization.
        If locPosition.Geometry.GeometryCase.Equals("Case5") And (locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.Endless) Then
            message = New ValidatingMessage(id.ToString, GetStatus(Status.InputNecessary_), My.Resources.EndlessAndCase5Hint)
        End If

        RefreshMessageList(message, id)

    End Sub

#End Region

#Region "Bearing"

    Protected Sub Check_MaximumUtilization(ByVal i As Integer)
        ' The stored utilization is scaled by 100 before the range check, so 0.95 is checked as
        ' 95.
        ValidatingRange(Of Double)(locPosition.GeneralStatements.MaximumUtilization * 100, IDList(i), "MaximumUtilization", My.Resources.ValueOfMaximumUtilization)
    End Sub

    ''' <summary>
    ''' Delegates to ExpansionJointValidation_X with input-needed status. Without a laying
    ''' selection, the id is refreshed with Nothing.
    ''' </summary>
    Private Sub Check_ExpansionJointValidation_X(ByVal i As Integer)
        Dim validation As New ExpansionJointValidation_X(locPosition, m_serviceContainer) With {.IdError = IDList(i), .StatusType = GetStatus(Status.InputNecessary_)}
        Dim hitSelection = m_serviceContainer.GetService(Of IHitSelection)()

        If hitSelection IsNot Nothing AndAlso hitSelection.LayingSelectionList IsNot Nothing Then
            RefreshMessageList(validation.GetMessage(hitSelection.LayingSelectionList), validation.IdError)
        Else
            RefreshMessageList(Nothing, validation.IdError)
        End If
    End Sub
    ''' <summary>
    ''' Same delegation as the x check, using ExpansionJointValidation_Y.
    ''' </summary>
    Private Sub Check_ExpansionJointValidation_Y(ByVal i As Integer)
        Dim validation As New ExpansionJointValidation_Y(locPosition, m_serviceContainer) With {.IdError = IDList(i), .StatusType = GetStatus(Status.InputNecessary_)}
        Dim hitSelection = m_serviceContainer.GetService(Of IHitSelection)()

        If hitSelection IsNot Nothing AndAlso hitSelection.LayingSelectionList IsNot Nothing Then
            RefreshMessageList(validation.GetMessage(hitSelection.LayingSelectionList), validation.IdError)
        Else
            RefreshMessageList(Nothing, validation.IdError)
        End If
    End Sub

    ''' <summary>
    ''' Reports under the fixed id 120006 regardless of i. Any upward or downward height offset of
    ''' the bearing gives the info.
    ''' </summary>
    Private Sub Check_Minimal_HeightOffset_Hint_OdOu(ByVal i As Integer)

        Dim message As ValidatingMessage = Nothing
        Dim id As Integer = 120006
        Dim text As String = My.Resources.MinimalHeightOffset_ODOU

        Select Case locPosition.Geometry.GeometryCase
            Case "Case1_1", "Case1_2", "Case2", "Case6"
                Dim hitBearingGeneric = DirectCast(locPosition.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
                If hitBearingGeneric IsNot Nothing Then


                    ' For a one-piece bearing the single offset parallel to x is tested.
                    ' Otherwise each x bearing part is tested, and any upward or downward offset
                    ' gives the info.
                    If hitBearingGeneric.Piece = BearingPieceType.OnePiece Then

                        If hitBearingGeneric.HeightOffsetParallelToX.OffsetType = HeightOffsetType.Downwards OrElse hitBearingGeneric.HeightOffsetParallelToX.OffsetType = HeightOffsetType.Upwards Then

                            message = New ValidatingMessage(id.ToString, Status.Info_, text)

                        End If

                    Else
                        If hitBearingGeneric.XBearingParts.Any(Function(part) part.HeightOffsetType = HeightOffsetType.Downwards OrElse part.HeightOffsetType = HeightOffsetType.Upwards) Then message = New ValidatingMessage(id.ToString, Status.Info_, text)
                    End If
                End If
            ' For the Case3 family both directions count. A one-piece bearing tests the x offset,
            ' then the y offset. A multipiece bearing tests the x parts, then the y parts.
            ' Geometry cases not listed leave message as Nothing, so the id is refreshed empty.
            Case "Case3", "Case4", "Case5"
                Dim hitBearingCase3 = DirectCast(locPosition.Bearing.GetComponent(Of HitBearingCase3), HitBearingCase3)
                If hitBearingCase3 IsNot Nothing Then


                    If hitBearingCase3.Piece = BearingPieceType.OnePiece Then

                        If hitBearingCase3.HeightOffsetParallelToX.OffsetType = HeightOffsetType.Downwards OrElse hitBearingCase3.HeightOffsetParallelToX.OffsetType = HeightOffsetType.Upwards Then

                            message = New ValidatingMessage(id.ToString, Status.Info_, text)


                        ElseIf hitBearingCase3.HeightOffsetParallelToY.OffsetType = HeightOffsetType.Downwards OrElse hitBearingCase3.HeightOffsetParallelToY.OffsetType = HeightOffsetType.Upwards Then

                            message = New ValidatingMessage(id.ToString, Status.Info_, text)


                        End If

                    Else

                        If hitBearingCase3.XBearingParts.Any(Function(part) part.HeightOffsetType = HeightOffsetType.Downwards OrElse part.HeightOffsetType = HeightOffsetType.Upwards) Then
                            message = New ValidatingMessage(id.ToString, Status.Info_, text)
                        ElseIf hitBearingCase3.YBearingParts.Any(Function(part) part.HeightOffsetType = HeightOffsetType.Downwards OrElse part.HeightOffsetType = HeightOffsetType.Upwards) Then
                            message = New ValidatingMessage(id.ToString, Status.Info_, text)
                        End If

                    End If

                End If
        End Select

        RefreshMessageList(message, id)

    End Sub

#End Region

End Class
