Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strings and images read from HIT.Printing.PagePrintingResultsRes.</summary>
    Friend Class PagePrintingResultsRes

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Printing.PagePrintingResultsRes", GetType(PagePrintingResultsRes).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ApprovalEndSentenceSC() As String
            Get
                Return ResourceManager.GetString("ApprovalEndSentenceSC", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BuildingMaterial() As String
            Get
                Return ResourceManager.GetString("BuildingMaterial", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BuiltInSituation() As String
            Get
                Return ResourceManager.GetString("BuiltInSituation", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CalculatedPointOfSupport() As String
            Get
                Return ResourceManager.GetString("CalculatedPointOfSupport", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CaseText() As String
            Get
                Return ResourceManager.GetString("CaseText", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckSumWarning() As String
            Get
                Return ResourceManager.GetString("CheckSumWarning", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChoosenHITelementsForAllPositions() As String
            Get
                Return ResourceManager.GetString("ChoosenHITelementsForAllPositions", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Comment() As String
            Get
                Return ResourceManager.GetString("Comment", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Concrete() As String
            Get
                Return ResourceManager.GetString("Concrete", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConcreteCover() As String
            Get
                Return ResourceManager.GetString("ConcreteCover", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConcreteSlab() As String
            Get
                Return ResourceManager.GetString("ConcreteSlab", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DalnonoIsoElemenTTypHIT() As String
            Get
                Return ResourceManager.GetString("DalnonoIsoElemenTTypHIT", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DalnonoIsoElemenTTypHITICC() As String
            Get
                Return ResourceManager.GetString("DalnonoIsoElemenTTypHITICC", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DecisiveForces() As String
            Get
                Return ResourceManager.GetString("DecisiveForces", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ElementHeight() As String
            Get
                Return ResourceManager.GetString("ElementHeight", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ElementsWithAnchorHeadRequireAdditionalSiteReinforcement() As String
            Get
                Return ResourceManager.GetString("ElementsWithAnchorHeadRequireAdditionalSiteReinforcement", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property EndPoint() As String
            Get
                Return ResourceManager.GetString("EndPoint", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property HIT2_RatioOfMandV() As String
            Get
                Return ResourceManager.GetString("HIT2_RatioOfMandV", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property HeightOffsetSKInfo() As String
            Get
                Return ResourceManager.GetString("HeightOffsetSKInfo", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property IfThereIsNoStiffBeamOrWallBelowTheFoorSideToWhichTheBalconyWillBeConnectedTheSupportHasToBeDesignedAccordingToChapter5OfKOMOCertificate22459() As String
            Get
                Return ResourceManager.GetString("IfThereIsNoStiffBeamOrWallBelowTheFoorSideToWhichTheBalconyWillBeConnectedTheSupportHasToBeDesignedAccordingToChapter5OfKOMOCertificate22459", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaxMoments() As String
            Get
                Return ResourceManager.GetString("MaxMoments", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaxShearForces() As String
            Get
                Return ResourceManager.GetString("MaxShearForces", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MinMoments() As String
            Get
                Return ResourceManager.GetString("MinMoments", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MinShearForces() As String
            Get
                Return ResourceManager.GetString("MinShearForces", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoPossibleSolution() As String
            Get
                Return ResourceManager.GetString("NoPossibleSolution", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoSolution() As String
            Get
                Return ResourceManager.GetString("NoSolution", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property OneOfTheTwoHITDDCornerElementsHasToBeInstalledUpsideDownToPreventBarCollision() As String
            Get
                Return ResourceManager.GetString("OneOfTheTwoHITDDCornerElementsHasToBeInstalledUpsideDownToPreventBarCollision", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Position() As String
            Get
                Return ResourceManager.GetString("Position", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProgramVersion() As String
            Get
                Return ResourceManager.GetString("ProgramVersion", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReinforcingSteel() As String
            Get
                Return ResourceManager.GetString("ReinforcingSteel", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlabCantilever() As String
            Get
                Return ResourceManager.GetString("SlabCantilever", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlabDimension() As String
            Get
                Return ResourceManager.GetString("SlabDimension", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlabGeometrySystem() As String
            Get
                Return ResourceManager.GetString("SlabGeometrySystem", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlabThickness() As String
            Get
                Return ResourceManager.GetString("SlabThickness", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlabWidth() As String
            Get
                Return ResourceManager.GetString("SlabWidth", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SolutionExists() As String
            Get
                Return ResourceManager.GetString("SolutionExists", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SpanLength() As String
            Get
                Return ResourceManager.GetString("SpanLength", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SpringConstant() As String
            Get
                Return ResourceManager.GetString("SpringConstant", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property StartPoint() As String
            Get
                Return ResourceManager.GetString("StartPoint", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property StaticForcesNotSaved() As String
            Get
                Return ResourceManager.GetString("StaticForcesNotSaved", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property StaticForcesNotShown() As String
            Get
                Return ResourceManager.GetString("StaticForcesNotShown", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SubLayingSection() As String
            Get
                Return ResourceManager.GetString("SubLayingSection", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SupportReactionCalculatedByFEM() As String
            Get
                Return ResourceManager.GetString("SupportReactionCalculatedByFEM", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SystemDimensions() As String
            Get
                Return ResourceManager.GetString("SystemDimensions", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheCalculatedLoadCapacitiesOnlyApplyToTheSelectedConnectionSituation() As String
            Get
                Return ResourceManager.GetString("TheCalculatedLoadCapacitiesOnlyApplyToTheSelectedConnectionSituation", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheChosenSystemWithAMultiPartLineSupportDividedIntoManyParts() As String
            Get
                Return ResourceManager.GetString("TheChosenSystemWithAMultiPartLineSupportDividedIntoManyParts", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheComplianceWithGeometricalRequirementsOf() As String
            Get
                Return ResourceManager.GetString("TheComplianceWithGeometricalRequirementsOf", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheDesignIncludingTheStaticValuesDoesOnlyApply() As String
            Get
                Return ResourceManager.GetString("TheDesignIncludingTheStaticValuesDoesOnlyApply", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheHITProductRangeIsCoveredBy() As String
            Get
                Return ResourceManager.GetString("TheHITProductRangeIsCoveredBy", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheHITProductRangeIsCoveredBy_NL() As String
            Get
                Return ResourceManager.GetString("TheHITProductRangeIsCoveredBy_NL", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheHITProductRangeIsCoveredBy_US() As String
            Get
                Return ResourceManager.GetString("TheHITProductRangeIsCoveredBy_US", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheProofOfConcreteEdgeFailureWithReducedResistance0100HasBeenDoneSeparately() As String
            Get
                Return ResourceManager.GetString("TheProofOfConcreteEdgeFailureWithReducedResistance0100HasBeenDoneSeparately", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheSoftwareAssumesTheExistenceOfAStiffBeam() As String
            Get
                Return ResourceManager.GetString("TheSoftwareAssumesTheExistenceOfAStiffBeam", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TheSoftwareAssumesTheExistenceOfAStiffBeamICC() As String
            Get
                Return ResourceManager.GetString("TheSoftwareAssumesTheExistenceOfAStiffBeamICC", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ThisHITElementMustBeManufacturedAsSpecialConstructionPleaseContactOurTechnicalSupport() As String
            Get
                Return ResourceManager.GetString("ThisHITElementMustBeManufacturedAsSpecialConstructionPleaseContactOurTechnicalSupport", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TorsionSpringWithCph() As String
            Get
                Return ResourceManager.GetString("TorsionSpringWithCph", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property UsingDalnonoInsulatedConnectionHIT2ZVAndHITBQZ() As String
            Get
                Return ResourceManager.GetString("UsingDalnonoInsulatedConnectionHIT2ZVAndHITBQZ", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Utilization() As String
            Get
                Return ResourceManager.GetString("Utilization", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property VerticalSupportWithCz() As String
            Get
                Return ResourceManager.GetString("VerticalSupportWithCz", Culture)
            End Get
        End Property

    End Class

End Namespace
