' Builds the load combinations for the CZ variants of the Case2 model, replacing the CombiGen
' inherited from Case2GenPL; the constructor only passes the service container up. CombiGen reads
' the partial safety factors and the Case2/3 loads from Pos.Loads and builds each combination as a
' list of numbered load case terms. It wraps each list with a matching text label in a
' LoadCombinationObjectTree and appends it to the CombinationRules of the list returned by
' FemBearingList.GetInstance(). Which combinations exist, and how many terms they carry, depends
' on whether mR exceeds NullTolerance in magnitude and whether HasExtraLiveLoads is set. The
' append order fixes each rule's position in that list.
Imports SellaVia.Calculation
Imports SellaVia.Math
Imports SellaVia.Container
Imports SellaVia.FEM
Imports SellaVia.Common
Imports HIT.Project
Imports FentaVan.Extensions
Imports FentaVan.Calculation
Imports SellaVia.Measurement
Imports HIT.Contract

''' <summary>
''' Definition Derived <b>FEM</b>-Modeler.
''' <br></br>
''' Modeler for calculation of "2 Free supported on 2 edges" over Circular-Impact-Zylinder.
''' </summary>
<FemGeneration(1, "Case2", "CZ, CZ HIT2, CZ EC2 HIT2")>
Public Class Case2GenCZ
    Inherits Case2GenPL

#Region "Constructors"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="servicecontainer">the FEMModeler-Servicecontainer to use externals</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal servicecontainer As IServiceProvider)
        MyBase.New(servicecontainer)
    End Sub

#End Region

    ''' <summary>
    ''' Overriden Load-Combinations
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CombiGen()

        ' Both components are fetched by type from Pos.Loads; PSFactors supplies every factor used
        ' below except the fixed 1.0 and 0.3.
        Dim PSFactors As PartialSafetyFactor_PL = Pos.Loads.GetComponent(Of PartialSafetyFactor_PL)()
        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)()
        Dim ld As SellaVia.Calculation.LoadCombination

        ' Every rule built here is appended to this list's CombinationRules in the order written,
        ' so moving a block changes where its rule ends up.
        Dim FBRoot As FemBearingList = FemBearingList.GetInstance()

        ' VB Or evaluates both sides. The first design combinations are created only when mR is
        ' non-zero beyond NullTolerance or extra live loads exist; otherwise the method goes
        ' straight to LF11. With the condition true, seven rules are appended in total; with it
        ' false, five.
        If Math.Abs(LoadsCase2to3.mR(LineMoment.kNm_m)) > NullTolerance Or Me.HasExtraLiveLoads Then

            ' Without extra live loads the combinations use cases 1 to 5; the Else branch repeats
            ' them with case 6 added at PSFactors.ExLineLoads.
            If Not Me.HasExtraLiveLoads Then

                Dim LoadCase As ILoadCombination

                'LF01 - LF05, Find max. effect
                LoadCase = New FentaVan.Calculation.LoadCombination
                ' Case 1 is the only Permanent term and is scaled by gSlab; cases 2 to 5 are
                ' Variable, each with its own factor from PSFactors.
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSFactors.gSlab))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, PSFactors.pSlab))        ' With extra live load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, PSFactors.mR))
                ' The label lists the same factors in the same order as the terms, each formatted
                ' with nf, so this text must be kept in step with the SubLoadCaseTerms above it.
                ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", PSFactors.gSlab.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf), PSFactors.pSlab.ToString(nf), PSFactors.mR.ToString(nf)), LoadCase)
                FBRoot.CombinationRules.Add(ld)


                'LF06 - LF10 Max Effect
                LoadCase = New FentaVan.Calculation.LoadCombination
                ' Same as the previous combination except that case 1 is taken at 1.0 instead of
                ' gSlab.
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, PSFactors.pSlab))        ' With extra live load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, PSFactors.mR))
                ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", 1.0.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf), PSFactors.pSlab.ToString(nf), PSFactors.mR.ToString(nf)), LoadCase)
                FBRoot.CombinationRules.Add(ld)

            Else

                Dim LoadCase As ILoadCombination

                'LF01 - LF05, Find max. effect
                LoadCase = New FentaVan.Calculation.LoadCombination
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSFactors.gSlab))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, PSFactors.pSlab))               ' With extra live load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, PSFactors.mR))         ' With train moment
                ' Case 6 is the only addition over the branch above; its factor and the L6 in the
                ' label both come from ExLineLoads.
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, PSFactors.ExLineLoads))
                ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6", PSFactors.gSlab.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf), PSFactors.pSlab.ToString(nf), PSFactors.mR.ToString(nf), PSFactors.ExLineLoads.ToString(nf)), LoadCase)
                FBRoot.CombinationRules.Add(ld)


                'LF06 - LF10 Max Effect
                LoadCase = New FentaVan.Calculation.LoadCombination
                ' Counterpart of the six-term combination with case 1 at 1.0, again differing only
                ' in that term and the first label factor.
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, PSFactors.pSlab))                ' With extra live load
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, PSFactors.mR))         ' With train moment
                LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, PSFactors.ExLineLoads))
                ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6", 1.0.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf), PSFactors.pSlab.ToString(nf), PSFactors.mR.ToString(nf), PSFactors.ExLineLoads.ToString(nf)), LoadCase)
                FBRoot.CombinationRules.Add(ld)

            End If

        End If


        'LF11
        Dim LoadCaseA As ILoadCombination

        ' LF11 to LF14 are appended whatever the condition above gave: a pair over cases 1 to 3
        ' and a pair over cases 1 to 4, each pair with case 1 first at gSlab and then at 1.0.
        LoadCaseA = New FentaVan.Calculation.LoadCombination
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSFactors.gSlab))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
        ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", PSFactors.gSlab.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf)), LoadCaseA)
        FBRoot.CombinationRules.Add(ld)


        'LF12
        LoadCaseA = New FentaVan.Calculation.LoadCombination
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
        ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", 1.0.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf)), LoadCaseA)
        FBRoot.CombinationRules.Add(ld)

        'LF13
        LoadCaseA = New FentaVan.Calculation.LoadCombination
        ' Adds case 4 at pSlab to the LF11 set; LF14 below repeats this with case 1 at 1.0.
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSFactors.gSlab))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, PSFactors.pSlab))        ' With extra live load
        ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4", PSFactors.gSlab.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf), PSFactors.pSlab.ToString(nf)), LoadCaseA)
        FBRoot.CombinationRules.Add(ld)

        'LF14
        LoadCaseA = New FentaVan.Calculation.LoadCombination
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.Cover))
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, PSFactors.Balustrade))          ' by Cover and Balustrade Load
        LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, PSFactors.pSlab))        ' With extra live load
        ld = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4", 1.0.ToString(nf), PSFactors.Cover.ToString(nf), PSFactors.Balustrade.ToString(nf), PSFactors.pSlab.ToString(nf)), LoadCaseA)
        FBRoot.CombinationRules.Add(ld)

        'LF15 - Cracking Serviceability Limit State
        If Math.Abs(LoadsCase2to3.mR(LineMoment.kNm_m)) > NullTolerance Or Me.HasExtraLiveLoads Then

            If Not Me.HasExtraLiveLoads Then

                ' without extra live load
                LoadCaseA = New FentaVan.Calculation.LoadCombination
                ' Case 1 enters at 1.0 and every variable case at a fixed 0.3, independent of
                ' PSFactors.
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 0.3))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, 0.3))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, 0.3))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, 0.3))
                ' The label names the variable cases as a range, L2:L5, instead of listing each
                ' one, so it must match the highest term number added above.
                ld = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L5)", 0.3), LoadCaseA)
                FBRoot.CombinationRules.Add(ld)

            Else

                ' With extra live load
                LoadCaseA = New FentaVan.Calculation.LoadCombination
                ' Same as the branch above with case 6 also at 0.3, so the label range extends to
                ' L6.
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 0.3))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, 0.3))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, 0.3))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, 0.3))
                LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, 0.3))
                ld = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L6)", 0.3), LoadCaseA)
                FBRoot.CombinationRules.Add(ld)

            End If


        Else


            ' Example: with mR within NullTolerance of zero and HasExtraLiveLoads false, only
            ' cases 1 to 4 enter, giving a label of the form L1+0.3*(L2:L4); together with LF11 to
            ' LF14 this makes five rules.
            LoadCaseA = New FentaVan.Calculation.LoadCombination
            LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
            LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 0.3))
            LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, 0.3))
            LoadCaseA.SubLoadCaseTerms.Add(LoadCaseA.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, 0.3))
            ld = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L4)", 0.3), LoadCaseA)
            FBRoot.CombinationRules.Add(ld)

        End If

    End Sub

End Class
