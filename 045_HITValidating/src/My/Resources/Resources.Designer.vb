''' <summary>The message texts of the validation (Resources.resx), in the current UI culture.</summary>
Namespace My.Resources
    Friend Module Resources
        Private m_resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If m_resourceManager Is Nothing Then
                    m_resourceManager = New Global.System.Resources.ResourceManager("HIT.Validating.Resources", GetType(Resources).Assembly)
                End If
                Return m_resourceManager
            End Get
        End Property

        Friend Property Culture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ASupportIsWithinTheSlabCantilever As String
            Get
                Return ResourceManager.GetString("ASupportIsWithinTheSlabCantilever", Culture)
            End Get
        End Property
        Friend ReadOnly Property AlternativelyYouMayChoose50cmCornerElements As String
            Get
                Return ResourceManager.GetString("AlternativelyYouMayChoose50cmCornerElements", Culture)
            End Get
        End Property
        Friend ReadOnly Property BEARING_NOTCHEND_MAXIMUM_FORMAT As String
            Get
                Return ResourceManager.GetString("BEARING_NOTCHEND_MAXIMUM_FORMAT", Culture)
            End Get
        End Property
        Friend ReadOnly Property BEARING_NOTCHEND_MINIMUM As String
            Get
                Return ResourceManager.GetString("BEARING_NOTCHEND_MINIMUM", Culture)
            End Get
        End Property
        Friend ReadOnly Property BEARING_NOTCHSTART_MAXIMUM_FORMAT As String
            Get
                Return ResourceManager.GetString("BEARING_NOTCHSTART_MAXIMUM_FORMAT", Culture)
            End Get
        End Property
        Friend ReadOnly Property BEARING_NOTCHSTART_MINIMUM As String
            Get
                Return ResourceManager.GetString("BEARING_NOTCHSTART_MINIMUM", Culture)
            End Get
        End Property
        Friend ReadOnly Property BearingValidation_ModifiedLoadTransfer_Default As String
            Get
                Return ResourceManager.GetString("BearingValidation_ModifiedLoadTransfer_Default", Culture)
            End Get
        End Property
        Friend ReadOnly Property BearingValidation_ModifiedLoadTransfer_NL As String
            Get
                Return ResourceManager.GetString("BearingValidation_ModifiedLoadTransfer_NL", Culture)
            End Get
        End Property
        Friend ReadOnly Property CalculatedPointOfSupportTx As String
            Get
                Return ResourceManager.GetString("CalculatedPointOfSupportTx", Culture)
            End Get
        End Property
        Friend ReadOnly Property CalculatedPointOfSupportTy As String
            Get
                Return ResourceManager.GetString("CalculatedPointOfSupportTy", Culture)
            End Get
        End Property
        Friend ReadOnly Property Case3SelectionInvalidFormat As String
            Get
                Return ResourceManager.GetString("Case3SelectionInvalidFormat", Culture)
            End Get
        End Property
        Friend ReadOnly Property Case3SelectionOnlyOneHit2WithCsb As String
            Get
                Return ResourceManager.GetString("Case3SelectionOnlyOneHit2WithCsb", Culture)
            End Get
        End Property
        Friend ReadOnly Property CheckSumWarning As String
            Get
                Return ResourceManager.GetString("CheckSumWarning", Culture)
            End Get
        End Property
        Friend ReadOnly Property ConcerningTheMaximumCantileverLengthPleaseRegardToDIN As String
            Get
                Return ResourceManager.GetString("ConcerningTheMaximumCantileverLengthPleaseRegardToDIN", Culture)
            End Get
        End Property
        Friend ReadOnly Property ConcreteCoverInTheCornerElementZoneCase5 As String
            Get
                Return ResourceManager.GetString("ConcreteCoverInTheCornerElementZoneCase5", Culture)
            End Get
        End Property
        Friend ReadOnly Property ContinuousBearingLengthCase5Format As String
            Get
                Return ResourceManager.GetString("ContinuousBearingLengthCase5Format", Culture)
            End Get
        End Property
        Friend ReadOnly Property CountOfHITElements As String
            Get
                Return ResourceManager.GetString("CountOfHITElements", Culture)
            End Get
        End Property
        Friend ReadOnly Property CountOfPositions As String
            Get
                Return ResourceManager.GetString("CountOfPositions", Culture)
            End Get
        End Property
        Friend ReadOnly Property Direction As String
            Get
                Return ResourceManager.GetString("Direction", Culture)
            End Get
        End Property
        Friend ReadOnly Property EdgeInfillNotPossible As String
            Get
                Return ResourceManager.GetString("EdgeInfillNotPossible", Culture)
            End Get
        End Property
        Friend ReadOnly Property Element As String
            Get
                Return ResourceManager.GetString("Element", Culture)
            End Get
        End Property
        Friend ReadOnly Property ElementHeightGreater0NotPermissionConform As String
            Get
                Return ResourceManager.GetString("ElementHeightGreater0NotPermissionConform", Culture)
            End Get
        End Property
        Friend ReadOnly Property EndlessAndCase5Hint As String
            Get
                Return ResourceManager.GetString("EndlessAndCase5Hint", Culture)
            End Get
        End Property
        Friend ReadOnly Property ForDesignReasonsDimensionbxIsLimitedTo500mm As String
            Get
                Return ResourceManager.GetString("ForDesignReasonsDimensionbxIsLimitedTo500mm", Culture)
            End Get
        End Property
        Friend ReadOnly Property HIT2NotAvailableHINT As String
            Get
                Return ResourceManager.GetString("HIT2NotAvailableHINT", Culture)
            End Get
        End Property
        Friend ReadOnly Property HIT2_RatioOfMandV As String
            Get
                Return ResourceManager.GetString("HIT2_RatioOfMandV", Culture)
            End Get
        End Property
        Friend ReadOnly Property HeightOffsetSKInfo As String
            Get
                Return ResourceManager.GetString("HeightOffsetSKInfo", Culture)
            End Get
        End Property
        Friend ReadOnly Property HeightOffsetSKInfo_StraightBar As String
            Get
                Return ResourceManager.GetString("HeightOffsetSKInfo_StraightBar", Culture)
            End Get
        End Property
        Friend ReadOnly Property HeightOffsetWidth As String
            Get
                Return ResourceManager.GetString("HeightOffsetWidth", Culture)
            End Get
        End Property
        Friend ReadOnly Property HeightOffsetWidthGreaterThan175 As String
            Get
                Return ResourceManager.GetString("HeightOffsetWidthGreaterThan175", Culture)
            End Get
        End Property
        Friend ReadOnly Property HightDifferenceLittlerOrEqualTheDifferenceOfSlabThicknessAndElementThickness As String
            Get
                Return ResourceManager.GetString("HightDifferenceLittlerOrEqualTheDifferenceOfSlabThicknessAndElementThickness", Culture)
            End Get
        End Property
        Friend ReadOnly Property ItIsRecommendedToAdhereTobxGreaterhHIT As String
            Get
                Return ResourceManager.GetString("ItIsRecommendedToAdhereTobxGreaterhHIT", Culture)
            End Get
        End Property
        Friend ReadOnly Property LkxSlabCantilever As String
            Get
                Return ResourceManager.GetString("LkxSlabCantilever", Culture)
            End Get
        End Property
        Friend ReadOnly Property LkySlabCantilever As String
            Get
                Return ResourceManager.GetString("LkySlabCantilever", Culture)
            End Get
        End Property
        Friend ReadOnly Property LoadTrainIsCompletelyOrPartiallyLocatedOutsideOfTheSlab As String
            Get
                Return ResourceManager.GetString("LoadTrainIsCompletelyOrPartiallyLocatedOutsideOfTheSlab", Culture)
            End Get
        End Property
        Friend ReadOnly Property MaximumCantileverLength As String
            Get
                Return ResourceManager.GetString("MaximumCantileverLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property MeasurementUnitNotImplementedFormatString As String
            Get
                Return ResourceManager.GetString("MeasurementUnitNotImplementedFormatString", Culture)
            End Get
        End Property
        Friend ReadOnly Property MinimalHeightOffset_ODOU As String
            Get
                Return ResourceManager.GetString("MinimalHeightOffset_ODOU", Culture)
            End Get
        End Property
        Friend ReadOnly Property MinimalHeightOffset_WALL As String
            Get
                Return ResourceManager.GetString("MinimalHeightOffset_WALL", Culture)
            End Get
        End Property
        Friend ReadOnly Property MinimumSlabHeightOf18RequiredForCNom5 As String
            Get
                Return ResourceManager.GetString("MinimumSlabHeightOf18RequiredForCNom5", Culture)
            End Get
        End Property
        Friend ReadOnly Property NoContinuousBearingVariantCanBeCalculated As String
            Get
                Return ResourceManager.GetString("NoContinuousBearingVariantCanBeCalculated", Culture)
            End Get
        End Property
        Friend ReadOnly Property OneOfTheTwoHITDDCornerElementsHasToBeInstalledUpsideDownToPreventBarCollision As String
            Get
                Return ResourceManager.GetString("OneOfTheTwoHITDDCornerElementsHasToBeInstalledUpsideDownToPreventBarCollision", Culture)
            End Get
        End Property
        Friend ReadOnly Property OneOrMoreLineLoadsAreCompletelyOrPartiallyLocatedOutsideOfTheSlab As String
            Get
                Return ResourceManager.GetString("OneOrMoreLineLoadsAreCompletelyOrPartiallyLocatedOutsideOfTheSlab", Culture)
            End Get
        End Property
        Friend ReadOnly Property OverlappingOfHTElementsIsNotPermitted As String
            Get
                Return ResourceManager.GetString("OverlappingOfHTElementsIsNotPermitted", Culture)
            End Get
        End Property
        Friend ReadOnly Property OverlappingOfHTElementsWithSupportAreasIsNotPermitted As String
            Get
                Return ResourceManager.GetString("OverlappingOfHTElementsWithSupportAreasIsNotPermitted", Culture)
            End Get
        End Property
        Friend ReadOnly Property OverlappingOfHTElementsWithTAElementsIsNotPermitted As String
            Get
                Return ResourceManager.GetString("OverlappingOfHTElementsWithTAElementsIsNotPermitted", Culture)
            End Get
        End Property
        Friend ReadOnly Property OverlappingOfTAElementsIsNotPermitted As String
            Get
                Return ResourceManager.GetString("OverlappingOfTAElementsIsNotPermitted", Culture)
            End Get
        End Property
        Friend ReadOnly Property OverlappingOfTAElementsWithSupportAreasIsNotPermitted As String
            Get
                Return ResourceManager.GetString("OverlappingOfTAElementsWithSupportAreasIsNotPermitted", Culture)
            End Get
        End Property
        Friend ReadOnly Property RangeOfValueFormatString As String
            Get
                Return ResourceManager.GetString("RangeOfValueFormatString", Culture)
            End Get
        End Property
        Friend ReadOnly Property SlabCantilever As String
            Get
                Return ResourceManager.GetString("SlabCantilever", Culture)
            End Get
        End Property
        Friend ReadOnly Property SlabCantileverMustBeLittler23OfSlabLength As String
            Get
                Return ResourceManager.GetString("SlabCantileverMustBeLittler23OfSlabLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property SlabLength As String
            Get
                Return ResourceManager.GetString("SlabLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property SlabThicknessGreaterElementThickness As String
            Get
                Return ResourceManager.GetString("SlabThicknessGreaterElementThickness", Culture)
            End Get
        End Property
        Friend ReadOnly Property SlabWidth As String
            Get
                Return ResourceManager.GetString("SlabWidth", Culture)
            End Get
        End Property
        Friend ReadOnly Property SpanLengthLittlerSlabLength As String
            Get
                Return ResourceManager.GetString("SpanLengthLittlerSlabLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property Support As String
            Get
                Return ResourceManager.GetString("Support", Culture)
            End Get
        End Property
        Friend ReadOnly Property SupportLengthXIsLessThanTheMinimumLength As String
            Get
                Return ResourceManager.GetString("SupportLengthXIsLessThanTheMinimumLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property SupportLengthYLessThanTheMinimumLength As String
            Get
                Return ResourceManager.GetString("SupportLengthYLessThanTheMinimumLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheComplianceWithGeometricalRequirementsOf As String
            Get
                Return ResourceManager.GetString("TheComplianceWithGeometricalRequirementsOf", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheLengthOfSupportX As String
            Get
                Return ResourceManager.GetString("TheLengthOfSupportX", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheLengthOfSupportY As String
            Get
                Return ResourceManager.GetString("TheLengthOfSupportY", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheLengthOfTheAdditionalLineLoad As String
            Get
                Return ResourceManager.GetString("TheLengthOfTheAdditionalLineLoad", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheLengthOfTheSupportMustBeGreaterOrEqual As String
            Get
                Return ResourceManager.GetString("TheLengthOfTheSupportMustBeGreaterOrEqual", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheLengthsOfTheFollowingBearingsAreSmallAs As String
            Get
                Return ResourceManager.GetString("TheLengthsOfTheFollowingBearingsAreSmallAs", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheLengthsOfTheFollowingBearingsMustBeAMul As String
            Get
                Return ResourceManager.GetString("TheLengthsOfTheFollowingBearingsMustBeAMul", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheMarginAroundTheFollowingBearingsAreInco As String
            Get
                Return ResourceManager.GetString("TheMarginAroundTheFollowingBearingsAreInco", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheMaximumDimensionBetweenCentreLinesOfTheOuterHTElementsMustNotExceedTheFollowingLimitHP0MSP1M As String
            Get
                Return ResourceManager.GetString("TheMaximumDimensionBetweenCentreLinesOfTheOuterHTElementsMustNotExceedTheFollowingLimitHP0MSP1M", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheMaximumDimensionBetweenCentreLinesOfTheOuterTAElementsMustNotExceedTheFollowingLimitHP0MSP1M As String
            Get
                Return ResourceManager.GetString("TheMaximumDimensionBetweenCentreLinesOfTheOuterTAElementsMustNotExceedTheFollowingLimitHP0MSP1M", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheProofOfLimitationOfTheConcreteStrutBearingCapacityAccordingToEN19921WasManuallyDisabled As String
            Get
                Return ResourceManager.GetString("TheProofOfLimitationOfTheConcreteStrutBearingCapacityAccordingToEN19921WasManuallyDisabled", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheSpanLength As String
            Get
                Return ResourceManager.GetString("TheSpanLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheSystemHasNoLoadsResulting As String
            Get
                Return ResourceManager.GetString("TheSystemHasNoLoadsResulting", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheSystemIsMovable As String
            Get
                Return ResourceManager.GetString("TheSystemIsMovable", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheThicknessbxOfTheHeightOffsetAndWallRespectivelyMustBe175mmAtLeast As String
            Get
                Return ResourceManager.GetString("TheThicknessbxOfTheHeightOffsetAndWallRespectivelyMustBe175mmAtLeast", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheTotalBearingLengthAlong As String
            Get
                Return ResourceManager.GetString("TheTotalBearingLengthAlong", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheTotalLengthOfSupportsB As String
            Get
                Return ResourceManager.GetString("TheTotalLengthOfSupportsB", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheTotalLengthOfSupportsL As String
            Get
                Return ResourceManager.GetString("TheTotalLengthOfSupportsL", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheValueOf0MustBeGreaterThanTheValueOf1 As String
            Get
                Return ResourceManager.GetString("TheValueOf0MustBeGreaterThanTheValueOf1", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheXValueOfTheAdditionalLineLoad As String
            Get
                Return ResourceManager.GetString("TheXValueOfTheAdditionalLineLoad", Culture)
            End Get
        End Property
        Friend ReadOnly Property TheYValueOfTheAdditionalLineLoad As String
            Get
                Return ResourceManager.GetString("TheYValueOfTheAdditionalLineLoad", Culture)
            End Get
        End Property
        Friend ReadOnly Property ThereHasToBeAtLeastOnSupportInXDirection As String
            Get
                Return ResourceManager.GetString("ThereHasToBeAtLeastOnSupportInXDirection", Culture)
            End Get
        End Property
        Friend ReadOnly Property ThereHasToBeAtLeastOnSupportInYDirection As String
            Get
                Return ResourceManager.GetString("ThereHasToBeAtLeastOnSupportInYDirection", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueHasToBeAtLeastFormat As String
            Get
                Return ResourceManager.GetString("ValueHasToBeAtLeastFormat", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfAdditionalLineLoadPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfAdditionalLineLoadPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfAtcMoment As String
            Get
                Return ResourceManager.GetString("ValueOfAtcMoment", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfAtcShearforce As String
            Get
                Return ResourceManager.GetString("ValueOfAtcShearforce", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfBalustradeDeadLoadPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfBalustradeDeadLoadPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfConcreteCover As String
            Get
                Return ResourceManager.GetString("ValueOfConcreteCover", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfCoverDeadLoadPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfCoverDeadLoadPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfCurrentFactor As String
            Get
                Return ResourceManager.GetString("ValueOfCurrentFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfDeadLoadOfSlab As String
            Get
                Return ResourceManager.GetString("ValueOfDeadLoadOfSlab", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfDeadLoadPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfDeadLoadPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfEdgeMoment As String
            Get
                Return ResourceManager.GetString("ValueOfEdgeMoment", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfEgdeMomentPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfEgdeMomentPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfElementThickness As String
            Get
                Return ResourceManager.GetString("ValueOfElementThickness", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfExclusivelyDeadLoadPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfExclusivelyDeadLoadPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfHightDifference As String
            Get
                Return ResourceManager.GetString("ValueOfHightDifference", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfLiveLoadOfSlab As String
            Get
                Return ResourceManager.GetString("ValueOfLiveLoadOfSlab", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfLiveLoadPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfLiveLoadPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfLoadArrangement As String
            Get
                Return ResourceManager.GetString("ValueOfLoadArrangement", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfLoadArrangementEdgeDistance As String
            Get
                Return ResourceManager.GetString("ValueOfLoadArrangementEdgeDistance", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfLoadArrangementLength As String
            Get
                Return ResourceManager.GetString("ValueOfLoadArrangementLength", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfMaximumUtilization As String
            Get
                Return ResourceManager.GetString("ValueOfMaximumUtilization", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfNoseHight As String
            Get
                Return ResourceManager.GetString("ValueOfNoseHight", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfNoseWidthBottom As String
            Get
                Return ResourceManager.GetString("ValueOfNoseWidthBottom", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfNoseWidthTop As String
            Get
                Return ResourceManager.GetString("ValueOfNoseWidthTop", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfSaftyClass As String
            Get
                Return ResourceManager.GetString("ValueOfSaftyClass", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfSlabDeadLoadPartialSafetyFactor As String
            Get
                Return ResourceManager.GetString("ValueOfSlabDeadLoadPartialSafetyFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfSlabThickness As String
            Get
                Return ResourceManager.GetString("ValueOfSlabThickness", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfSnowLoad As String
            Get
                Return ResourceManager.GetString("ValueOfSnowLoad", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfSnowLoadShapeFactor As String
            Get
                Return ResourceManager.GetString("ValueOfSnowLoadShapeFactor", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfTheAdditionalLineDeadLoad As String
            Get
                Return ResourceManager.GetString("ValueOfTheAdditionalLineDeadLoad", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfTheAdditionalLineLiveLoad As String
            Get
                Return ResourceManager.GetString("ValueOfTheAdditionalLineLiveLoad", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfTorsionSpring As String
            Get
                Return ResourceManager.GetString("ValueOfTorsionSpring", Culture)
            End Get
        End Property
        Friend ReadOnly Property ValueOfVerticalSpring As String
            Get
                Return ResourceManager.GetString("ValueOfVerticalSpring", Culture)
            End Get
        End Property
        Friend ReadOnly Property WeightOfBalustrade As String
            Get
                Return ResourceManager.GetString("WeightOfBalustrade", Culture)
            End Get
        End Property
        Friend ReadOnly Property WeightOfCovering As String
            Get
                Return ResourceManager.GetString("WeightOfCovering", Culture)
            End Get
        End Property
        Friend ReadOnly Property XBearingPartHeightOffsetWidthGreaterThan175 As String
            Get
                Return ResourceManager.GetString("XBearingPartHeightOffsetWidthGreaterThan175", Culture)
            End Get
        End Property
        Friend ReadOnly Property YBearingPartHeightOffsetWidthGreaterThan175 As String
            Get
                Return ResourceManager.GetString("YBearingPartHeightOffsetWidthGreaterThan175", Culture)
            End Get
        End Property
    End Module
End Namespace
