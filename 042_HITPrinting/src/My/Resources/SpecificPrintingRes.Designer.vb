Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strings and images read from HIT.Printing.SpecificPrintingRes.</summary>
    Friend Class SpecificPrintingRes

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Printing.SpecificPrintingRes", GetType(SpecificPrintingRes).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property AdditionalLineLoads() As String
            Get
                Return ResourceManager.GetString("AdditionalLineLoads", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BRL0505() As String
            Get
                Return ResourceManager.GetString("BRL0505", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BalustradeLoad() As String
            Get
                Return ResourceManager.GetString("BalustradeLoad", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BaseLayer() As String
            Get
                Return ResourceManager.GetString("BaseLayer", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BuildingPhysics() As String
            Get
                Return ResourceManager.GetString("BuildingPhysics", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BuildingPhysics1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BuildingPhysics1", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property BuildingPhysics2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BuildingPhysics2", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property BuildingPhysicsPsiCalculatorText() As String
            Get
                Return ResourceManager.GetString("BuildingPhysicsPsiCalculatorText", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property BuldingPhysicsCertificateText() As String
            Get
                Return ResourceManager.GetString("BuldingPhysicsCertificateText", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CE_HIT_18_0189() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CE_HIT_18_0189", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property CharacteristicValuesEnEV() As String
            Get
                Return ResourceManager.GetString("CharacteristicValuesEnEV", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CharacteristicValuesSC() As String
            Get
                Return ResourceManager.GetString("CharacteristicValuesSC", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Circulating() As String
            Get
                Return ResourceManager.GetString("Circulating", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CountOfCSB() As String
            Get
                Return ResourceManager.GetString("CountOfCSB", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CountOfShearForceBars() As String
            Get
                Return ResourceManager.GetString("CountOfShearForceBars", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property CountOfTensionBars() As String
            Get
                Return ResourceManager.GetString("CountOfTensionBars", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeadLoad() As String
            Get
                Return ResourceManager.GetString("DeadLoad", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeadLoadOfSlab() As String
            Get
                Return ResourceManager.GetString("DeadLoadOfSlab", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DistributedLiveLoad() As String
            Get
                Return ResourceManager.GetString("DistributedLiveLoad", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DueToHITElement() As String
            Get
                Return ResourceManager.GetString("DueToHITElement", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property DueToSlab() As String
            Get
                Return ResourceManager.GetString("DueToSlab", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property EdgeMoment() As String
            Get
                Return ResourceManager.GetString("EdgeMoment", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Evidence2ndBearingWay() As String
            Get
                Return ResourceManager.GetString("Evidence2ndBearingWay", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property EvidenceOfThe2ndBearingWayWasManuallyDisabledAndMust() As String
            Get
                Return ResourceManager.GetString("EvidenceOfThe2ndBearingWayWasManuallyDisabledAndMust", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExteriorPlaster() As String
            Get
                Return ResourceManager.GetString("ExteriorPlaster", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property FacadeInsulation() As String
            Get
                Return ResourceManager.GetString("FacadeInsulation", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property FireProtection() As String
            Get
                Return ResourceManager.GetString("FireProtection", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property FireProtection1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FireProtection1", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property FireResistanceRequirementsText() As String
            Get
                Return ResourceManager.GetString("FireResistanceRequirementsText", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property FireResistanceTheChoosenUnitsFulfillTheRequirementsOfFireProtectionClassR90AccordingToASTME119() As String
            Get
                Return ResourceManager.GetString("FireResistanceTheChoosenUnitsFulfillTheRequirementsOfFireProtectionClassR90AccordingToASTME119", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property FootfallSoundInsulation() As String
            Get
                Return ResourceManager.GetString("FootfallSoundInsulation", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ICC() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ICC", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property InsulatingStrips() As String
            Get
                Return ResourceManager.GetString("InsulatingStrips", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property InsulatingWidthIn() As String
            Get
                Return ResourceManager.GetString("InsulatingWidthIn", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property InteriorPlaster() As String
            Get
                Return ResourceManager.GetString("InteriorPlaster", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property KOMO_K65049() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("KOMO_K65049", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property LayingNecessarySiteReinforcement() As String
            Get
                Return ResourceManager.GetString("LayingNecessarySiteReinforcement", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LayingNecessarySiteReinforcementSC() As String
            Get
                Return ResourceManager.GetString("LayingNecessarySiteReinforcementSC", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Layingsection() As String
            Get
                Return ResourceManager.GetString("Layingsection", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LiveLoad() As String
            Get
                Return ResourceManager.GetString("LiveLoad", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadArrangement() As String
            Get
                Return ResourceManager.GetString("LoadArrangement", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadCaseCombinations() As String
            Get
                Return ResourceManager.GetString("LoadCaseCombinations", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadCaseInitial() As String
            Get
                Return ResourceManager.GetString("LoadCaseInitial", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadCases() As String
            Get
                Return ResourceManager.GetString("LoadCases", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadCombinationInitial() As String
            Get
                Return ResourceManager.GetString("LoadCombinationInitial", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Loading() As String
            Get
                Return ResourceManager.GetString("Loading", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadingCcharacteristicValues() As String
            Get
                Return ResourceManager.GetString("LoadingCcharacteristicValues", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadsAccordingToNationalRegulations() As String
            Get
                Return ResourceManager.GetString("LoadsAccordingToNationalRegulations", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaxMoment() As String
            Get
                Return ResourceManager.GetString("MaxMoment", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaxShearForce() As String
            Get
                Return ResourceManager.GetString("MaxShearForce", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaxUtilizationOfTheShearForceBars() As String
            Get
                Return ResourceManager.GetString("MaxUtilizationOfTheShearForceBars", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaxUtilizationOfTheTensionBars() As String
            Get
                Return ResourceManager.GetString("MaxUtilizationOfTheTensionBars", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MinMoment() As String
            Get
                Return ResourceManager.GetString("MinMoment", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property MinShearForce() As String
            Get
                Return ResourceManager.GetString("MinShearForce", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Moment() As String
            Get
                Return ResourceManager.GetString("Moment", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property PSIChartXAxisDescription() As String
            Get
                Return ResourceManager.GetString("PSIChartXAxisDescription", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property PSIChartYAxisDescription() As String
            Get
                Return ResourceManager.GetString("PSIChartYAxisDescription", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property PayloadsReduction() As String
            Get
                Return ResourceManager.GetString("PayloadsReduction", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseNoticeThatForUnitsWithBendedShearBar() As String
            Get
                Return ResourceManager.GetString("PleaseNoticeThatForUnitsWithBendedShearBar", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Pos() As String
            Get
                Return ResourceManager.GetString("Pos", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecommendedPrecamber() As String
            Get
                Return ResourceManager.GetString("RecommendedPrecamber", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReinforcedConcreteCeiling() As String
            Get
                Return ResourceManager.GetString("ReinforcedConcreteCeiling", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property RemainingStructuralCapacityOf2ndBearingWay() As String
            Get
                Return ResourceManager.GetString("RemainingStructuralCapacityOf2ndBearingWay", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequiredStructuralCapacityOf2ndBearingWay() As String
            Get
                Return ResourceManager.GetString("RequiredStructuralCapacityOf2ndBearingWay", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequiredSupplementaryReinforcement() As String
            Get
                Return ResourceManager.GetString("RequiredSupplementaryReinforcement", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Screed() As String
            Get
                Return ResourceManager.GetString("Screed", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShearForce() As String
            Get
                Return ResourceManager.GetString("ShearForce", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Slab() As String
            Get
                Return ResourceManager.GetString("Slab", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlabWeight() As String
            Get
                Return ResourceManager.GetString("SlabWeight", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SnowLoad() As String
            Get
                Return ResourceManager.GetString("SnowLoad", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property SuggestedSlabPrecamber() As String
            Get
                Return ResourceManager.GetString("SuggestedSlabPrecamber", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WallConstruction() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WallConstruction", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property WeightOfCovering() As String
            Get
                Return ResourceManager.GetString("WeightOfCovering", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WeightOfRailing() As String
            Get
                Return ResourceManager.GetString("WeightOfRailing", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property WeightOfSlab() As String
            Get
                Return ResourceManager.GetString("WeightOfSlab", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Width() As String
            Get
                Return ResourceManager.GetString("Width", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property defined() As String
            Get
                Return ResourceManager.GetString("defined", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property from() As String
            Get
                Return ResourceManager.GetString("from", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ü_MPA_NRW_HIT_SDV_SMV_SZV() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ü_MPA_NRW_HIT_SDV_SMV_SZV", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Class

End Namespace
