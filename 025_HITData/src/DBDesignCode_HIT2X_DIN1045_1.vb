' Selects thermal-break connection elements for a slab joint from load arguments.
' GetSelectableElement resets the fallback flag and calls GetSelectableElementRun, which decides
' the case from the signs of the line moments and shears. For the MVX, MVXL, ZVX, ZDX, DD, DDL and
' DVL types, a GetHit2Element* method packs its inputs into a Parameter object and hands it to the
' matching *Legacy method. That method queries resistances through GetHit2Elements and
' PocoFallback, then builds the selection with a named factory from SelectedElementFactories. The
' per-type results are merged into one list, filtered by the wished type patterns, retried once
' with fallback enabled when nothing is left and the design settings allow it, and then priced.
' The class shares state between calls: dataArgs, m_dataArgs, m_fallback.EnableFallback and
' Concrete, which the ZVX and ZDX paths overwrite.
Imports JetOleDb
Imports HIT.Contract
Imports HIT.Contract.Sc
Imports HIT.Data.Elements
Imports HIT.Data.Elements.Factories
Imports HIT.Data.Elements.Poco
Imports HIT.Data.Graphic
Imports FentaVan.Extensions
Imports SellaVia
''' <summary>
''' Reads conn, Concrete, ConcreteSlab, Position and the base DataElementFactory without declaring
''' them here. The search paths need conn to be a usable OleDb connection and
''' Position.GeneralStatements to be filled in.
''' </summary>
Friend Class DBDesignCode_HIT2X_DIN1045_1
    Inherits DBDesignCodeFundation
    Private Const SearchWithPoco As Boolean = True

    ''' <summary>
    ''' Opened in the constructor from the same connection string as the base class. Used by the
    ''' Search*Element methods and by GetHtResistances.
    ''' </summary>
    Private m_hitSearch As IHitSearch
    ''' <summary>
    ''' Source of HT resistances for GetHtResistances.
    ''' </summary>
    Private m_htSearch As IHtSearch
    ''' <summary>
    ''' Source of SC resistances for GetScResistances, queried by section A or B.
    ''' </summary>
    Private m_scSearch As IScSearch
    ''' <summary>
    ''' Wraps the base connection. GetHit2Elements queries through it. Its EnableFallback flag is
    ''' set to False at the start of each GetSelectableElement call, set to True only for the retry
    ''' pass, and passed on by the ZVX, ZDX, DDL and DVL search methods.
    ''' </summary>
    Private m_fallback As PocoFallback
    ''' <summary>
    ''' Set by GetSelectableElementRun when the arguments are IHIT2DataArguments, and set to Nothing
    ''' otherwise. MaximumUtilization and the MVX, MVXL, DDL and DVL parameter builders read it, so
    ''' those builders see defaults when it is Nothing.
    ''' </summary>
    Protected dataArgs As IHIT2DataArguments
    ''' <summary>
    ''' One shared instance, passed unchanged into the ZVX, ZDX, DD, DDL and DVL parameter objects.
    ''' </summary>
    Protected resistanceCalculationHeightOffsetOD As New ResistanceCalculationHeightOffsetOD()
    Protected m_GraphicDataBase As IHitGraphicDataBase

    ''' <summary>
    ''' Runs once for the type, before the first instance or shared member is used. The element,
    ''' selection and concrete edge-failure factories are therefore handed to
    ''' SelectedElementFactories before any search method calls GetFactory.
    ''' </summary>
    Shared Sub New()
        Call SelectedElementFactories.Construct(
            New ActivatorFactory(Of IHit2Element, Hit2Element),
            New ActivatorFactory(Of ISelectableHitElement(Of HIT.Contract.IHit2Element), SelectedHitElement(Of HIT.Contract.IHit2Element)),
            New ConcreteEdgeFailureFactory())
    End Sub

    Public Sub New(serviceProvider As IServiceProvider, connectionString As String)
        ' The base constructor runs first and provides conn, which the PocoFallback below is built
        ' on.
        MyBase.New(serviceProvider, connectionString)
        m_GraphicDataBase = serviceProvider.GetService(Of IHitGraphicDataBase)
        ' The same angle provider instance goes into every MVXL, ZVX and ZDX parameter that this
        ' object creates.
        m_ShearReinforcementAngleProvider = New ShearReinforcementAngleProvider()

        ' Bound to the base connection, so it must be created after MyBase.New has run.
        m_fallback = New PocoFallback(conn)

        ' The three search services each receive the raw connection string rather than the open
        ' conn.
        m_hitSearch = SearchFactory.CreateHitSearch(connectionString)
        m_htSearch = SearchFactory.CreateHtSearch(connectionString)
        m_scSearch = SearchFactory.CreateScSearch(connectionString)
    End Sub

#Region "Properties"

    '''<inheritdoc/>
    Public Overloads Property DataElementFactory As CustomDataElementFactory
        Get
            ' TryCast gives Nothing instead of throwing when the base factory is of another type.
            ' The parameter builders receive both the base factory and this typed view, so either
            ' one may be Nothing.
            Return TryCast(MyBase.DataElementFactory, CustomDataElementFactory)
        End Get
        Set(value As CustomDataElementFactory)
            MyBase.DataElementFactory = value
        End Set
    End Property

    '''<inheritdoc/>
    Public Overrides Property AllowHIT2 As Boolean
        Get
            ' Reports True whatever was assigned. The setter still forwards the value to the base,
            ' so base code that reads its own field sees the assigned value.
            Return True
        End Get
        Set(value As Boolean)
            MyBase.AllowHIT2 = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Upper bound on utilization handed to every parameter builder. Without data arguments it is
    ''' 1.01, otherwise the caller's value.
    ''' </summary>
    Protected ReadOnly Property MaximumUtilization As Double
        Get
            If dataArgs Is Nothing Then
                Return 1.01
            Else
                Return dataArgs.MaximumUtilization
            End If
        End Get
    End Property

    ''' <summary>
    ''' Finds the characteristic strength in the concrete name with the pattern C, two digits,
    ''' slash, two digits, where spaces are allowed around each part. For "C25/30" or "C 25 / 30"
    ''' the first group "25" gives 25. A name that does not match gives 0, which GetPreCamper treats
    ''' as C20/25.
    ''' </summary>
    Private Function GetConcrete_fck() As Integer
        Dim pattern = "C *(\d{2}) *\/ *(\d{2})"
        Dim mr = Text.RegularExpressions.Regex.Match(Position.GeneralStatements.Concrete.Name, pattern)

        If mr.Success Then
            ' The group holds exactly two digits, so the Int16 conversion cannot overflow.
            Return Convert.ToInt16(mr.Groups(1).Value)
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Passes straight through to the HIT search service with the given concrete and the main
    ''' types.
    ''' </summary>
    Protected Function SearchHitElements(concrete As String, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double, ParamArray maintypes As String()) As IEnumerable(Of IHitElementWithResistance)

        Return m_hitSearch.GetResistances(concrete, height, length, m1, m2, v1, v2, maintypes)

    End Function

    ''' <summary>
    ''' Overridable so that a derived class can supply HT resistances from another source. The
    ''' forces arrive already converted to kN and kNm.
    ''' </summary>
    Protected Overridable Function GetHtResistances(insulatingWidth As EInsulatingWidth, concrete As String, elementHeight As Double, concreteCover As Double, hrdParallel As Double, hrdPerpendicular As Double, mrd As Double) As IEnumerable(Of IHitHtResistance)
        Return m_htSearch.GetResistances(insulatingWidth, concrete, elementHeight, concreteCover, hrdParallel, hrdPerpendicular, mrd)
    End Function

    ''' <summary>
    ''' Queries SC resistances for one section and returns them grouped in a fixed order: names
    ''' containing "SZV" first, then "SMV", then "SDV". Within each group the order of the search
    ''' result is kept. Names containing none of the three tags are left out. GetHit2ElementSC
    ''' selects the first entry by default, so this grouping decides the default choice.
    ''' </summary>
    Protected Overridable Function GetScResistances(insulatingWidth As EInsulatingWidth, concrete As String, elementHeight As Double, concreteCover As Double, section As EScSection, ved As Double, med_minus As Double, med_plus As Double) As IEnumerable(Of IHitScResistance)
        Dim resistances As IEnumerable(Of IHitScResistance) = Nothing

        ' Only SectionA and SectionB are handled, and each queries with the element height rather
        ' than height minus cover.
        Select Case section
            Case EScSection.SectionB
                resistances = m_scSearch.GetResistanceBySectionBOnly(elementHeight, concrete, insulatingWidth, ved, med_minus, med_plus)
            Case EScSection.SectionA
                resistances = m_scSearch.GetResistanceBySectionAOnly(elementHeight, concrete, insulatingWidth, ved, med_minus, med_plus)
        End Select
        ' String.Contains compares ordinally, so the tags must be upper case in the element names
        ' to match.
        Dim ResistancesSZV = resistances.Where(Function(n) n.ElementName.Contains("SZV")).ToList
        Dim ResistancesSMV = resistances.Where(Function(n) n.ElementName.Contains("SMV")).ToList
        Dim ResistancesSDV = resistances.Where(Function(n) n.ElementName.Contains("SDV")).ToList
        Dim arr As New List(Of IHitScResistance)
        If ResistancesSZV.Count > 0 Then
            arr.AddRange(ResistancesSZV)
        End If
        If ResistancesSMV.Count > 0 Then
            arr.AddRange(ResistancesSMV)
        End If
        If ResistancesSDV.Count > 0 Then
            arr.AddRange(ResistancesSDV)
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Builds the MVX parameter from the loads and the current position and slab context, then
    ''' takes the legacy query path. SearchMvxElement is not called here. A derived class can route
    ''' to it by overriding GetHit2ElementMVXLegacy.
    ''' </summary>
    Protected Overridable Function GetHit2ElementMVX(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m_1 As Double, m_2 As Double, v_1 As Double, v_2 As Double, staticForces As IStaticForces, loadFactor As Double,
                                                     nomC As Double, incTopCoverConstructive As Integer) As ISelectableHitElement
        ' MyBase.DataElementFactory and DataElementFactory are the same object seen through two
        ' types. The bearing properties are Nothing when there are no data arguments.
        Dim parameter = Mvx.Parameter.Create(l, h, insulatingWidth, m_1, m_2, v_1, v_2, staticForces, loadFactor, nomC, incTopCoverConstructive,
                                              dataArgs?.BearingProperties, MyBase.DataElementFactory, DataElementFactory, MaximumUtilization, Position.Geometry.GeometryCase, Position.GeneralStatements.SlabType, Concrete, ConcreteSlab)
        Return GetHit2ElementMVXLegacy(parameter)
    End Function

    ''' <summary>
    ''' Queries the HIT search service directly instead of going through PocoFallback. It uses the
    ''' effective height h - nomC and a fixed length of 1000. For example h = 220 and nomC = 30
    ''' query height 190.
    ''' </summary>
    Protected Function SearchMvxElement(parameter As Mvx.Parameter) As ISelectableHitElement
        Dim resistances = m_hitSearch.GetResistancesMvx(Concrete, parameter.insulatingWidth, parameter.h - parameter.nomC, 1000, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2).ToList
        ' ToList never yields Nothing, so the Count check is what rejects an empty search.
        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If
        ' Only element lengths of 1000, 500 or 250 (within 0.001) give a selection. The database
        ' rows are still read at length 1000. Any other length, for example 750, returns Nothing
        ' after the query has already run.
        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If
        Return SelectedElementFactories.GetFactory("MVX").Create(resistances, parameter)
    End Function


    ''' <summary>
    ''' Legacy MVX path: the query runs at length 1000 with the effective height h - nomC. The
    ''' factory then builds the selection from the rows and the parameter.
    ''' </summary>
    Protected Overridable Function GetHit2ElementMVXLegacy(parameter As Mvx.Parameter) As ISelectableHitElement
        ' GetHit2Elements returns an empty array rather than Nothing when no builder matches, so
        ' the Count test below catches a miss.
        Dim resistances = GetHit2Elements("MVX", parameter.h - parameter.nomC, 1000, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth)

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If

        ' Same length rule as SearchMvxElement: 1000, 500 or 250 are accepted, any other value
        ' returns Nothing.
        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If

        Return SelectedElementFactories.GetFactory("MVX").Create(resistances, parameter)
    End Function


    ''' <summary>
    ''' Same as the MVX builder but for MVXL, and it also passes the shared shear reinforcement
    ''' angle provider into the parameter.
    ''' </summary>
    Protected Overridable Function GetHit2ElementMVXL(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m_1 As Double, m_2 As Double, v_1 As Double, v_2 As Double, staticForces As IStaticForces, loadFactor As Double,
                                                     nomC As Double, incTopCoverConstructive As Integer) As ISelectableHitElement
        Dim parameter = Mvxl.Parameter.Create(l, h, insulatingWidth, m_1, m_2, v_1, v_2, staticForces, loadFactor, nomC, incTopCoverConstructive,
                                              dataArgs?.BearingProperties, MyBase.DataElementFactory, DataElementFactory, MaximumUtilization, Position.Geometry.GeometryCase, Position.GeneralStatements.SlabType, m_ShearReinforcementAngleProvider, Concrete, ConcreteSlab)
        Return GetHit2ElementMVXLLegacy(parameter)
    End Function

    ''' <summary>
    ''' Direct MVXL search at effective height h - nomC and length 1000, followed by the same
    ''' 1000/500/250 length rule as the MVX search.
    ''' </summary>
    Protected Function SearchMvxlElement(parameter As Mvxl.Parameter) As ISelectableHitElement
        Dim resistances = m_hitSearch.GetResistancesMvxl(Concrete, parameter.insulatingWidth, parameter.h - parameter.nomC, 1000, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2).ToList

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If

        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If
        Return SelectedElementFactories.GetFactory("MVXL").Create(resistances, parameter)
    End Function

    ''' <summary>
    ''' Legacy MVXL path. Unlike the MVX legacy path it has no length rule, so any requested length
    ''' gets a selection when rows exist for length 1000.
    ''' </summary>
    Protected Overridable Function GetHit2ElementMVXLLegacy(parameter As Mvxl.Parameter) As ISelectableHitElement
        Dim resistances = GetHit2Elements("MVXL", parameter.h - parameter.nomC, 1000, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth)
        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        Else
            Return SelectedElementFactories.GetFactory("MVXL").Create(resistances, parameter)
        End If
    End Function

    ''' <summary>
    ''' Builds the ZVX parameter from one moment m and one shear q, then takes the legacy path. The
    ''' corner flag, direction and bearing come from m_dataArgs, the value stored by the most recent
    ''' GetSelectableElement call.
    ''' </summary>
    Protected Overridable Function GetHit2ElementZVX(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m As Double, q As Double, staticForces As IStaticForces, loadFactor As Double,
                                                     nomC As Double, incTopCoverConstructive As Integer, Optional elementConditions As List(Of IDictionary(Of String, String)) = Nothing) As ISelectableHitElement

        ' Concrete is reduced to one of two database grades: "C20/25" stays, anything else, for
        ' example "C30/37", becomes "C25/30". The property keeps the new value, so later queries
        ' in the same object also use it.
        If Concrete = "C20/25" Then
            Concrete = "C20/25"
        Else
            Concrete = "C25/30"
        End If
        Dim isCorner As Boolean = False
        Dim direction As String = Nothing
        Dim bears As IBearingProperties = Nothing
        ' Without HIT2 arguments the element is treated as a non-corner with no direction and no
        ' bearing.
        If m_dataArgs IsNot Nothing Then
            isCorner = m_dataArgs.IsCorner
            direction = m_dataArgs.Direction
            bears = m_dataArgs.BearingProperties
        End If
        Dim parameter = Zvx.Parameter.Create(l, h, insulatingWidth, m, q, staticForces, loadFactor, nomC, incTopCoverConstructive, bears, MyBase.DataElementFactory, DataElementFactory,
                                             MaximumUtilization, resistanceCalculationHeightOffsetOD, Position.Geometry.GeometryCase, Position.GeneralStatements.SlabType, Concrete, ConcreteSlab,
                                             m_MIN_ShearBarDs, isCorner, direction, m_ShearReinforcementAngleProvider, elementConditions)
        ' Routes shear bar diameter formatting through an overridable method, so that a derived
        ' design code can change how the diameter appears in element names.
        parameter.ShearbarDiameterNameConvert = AddressOf ConvertToShearbarDiameterNamePart

        Return GetHit2ElementZVXLegacy(parameter)
    End Function

    ''' <summary>
    ''' Direct ZVX search. A requested length of 333 (within 0.001) queries 333 rows, any other
    ''' length queries 1000. The current fallback flag is passed so that the retry pass in
    ''' GetSelectableElement can widen the search.
    ''' </summary>
    Protected Function SearchZvxElement(parameter As Zvx.Parameter) As ISelectableHitElement
        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        Dim resistances = m_hitSearch.GetResistancesZvx(Concrete, parameter.insulatingWidth, parameter.h, l, parameter.m, parameter.q, m_fallback.EnableFallback).ToList
        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If
        ' Length rule after the query: only 1000, 500 or 250 continue to the factory.
        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If
        Return SelectedElementFactories.GetFactory("ZVX").Create(resistances, parameter)
    End Function

    ''' <summary>
    ''' Legacy ZVX path. The height is used as given, without subtracting nomC as the MVX and DD
    ''' paths do.
    ''' </summary>
    Protected Overridable Function GetHit2ElementZVXLegacy(parameter As Zvx.Parameter) As ISelectableHitElement

        ' Opens the shared connection if a previous step left it closed, before the PocoFallback
        ' queries below.
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If

        ' The rows are stored per 333 or per 1000 length. For example l = 333.0004 selects 333 and
        ' l = 500 selects 1000.
        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        ' ZVX rows have a single moment and a single shear, so m fills both moment slots and q
        ' fills both shear slots.
        Dim resistances = GetHit2Elements("ZVX", parameter.h, l, parameter.m, parameter.m, parameter.q, parameter.q, parameter.insulatingWidth, parameter.elementConditions)


        Dim fallbackResistances As IEnumerable(Of Hit2Resistance) = Nothing
        ' The extra query with fallback enabled runs only when some row is flagged
        ' Is1_3VRdStatisfied. Those rows are the only ones GetFallbackElement looks up in the
        ' pool, so the pool is never read while it is Nothing.
        If resistances.Any(Function(e) e.Is1_3VRdStatisfied) Then
            fallbackResistances = GetHit2Elements("ZVX", parameter.h, l, parameter.m, parameter.m, parameter.q, parameter.q, parameter.insulatingWidth, True, parameter.elementConditions)
        End If

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        Else
            ' The factory can call this later for any chosen row. A row that is not flagged comes
            ' back unchanged, and a flagged row is swapped for its match in the fallback pool.
            ' Either way the result is converted to IHitResistance in kNm/m and kN/m.
            parameter.FallbackProvider = Function(resistance As Hit2Resistance) As IHitResistance
                                             Return ConvertToInterface(GetFallbackElement(resistance, fallbackResistances))
                                         End Function
            Return SelectedElementFactories.GetFactory("ZVX").Create(resistances, parameter)
        End If

    End Function
    ''' <summary>
    ''' Builds the ZDX parameter for pure shear with a maximum and a minimum value. It opens the
    ''' connection and normalizes Concrete like the ZVX path, and takes the corner data from
    ''' m_dataArgs.
    ''' </summary>
    Protected Overridable Function GetHit2ElementZDX(l As Double, h As Double, insulatingWidth As EInsulatingWidth, v_max As Double, v_min As Double, staticForces As IStaticForces, loadFactor As Double,
                                                     nomC As Double, incTopCoverConstructive As Integer, Optional elementConditions As List(Of IDictionary(Of String, String)) = Nothing) As ISelectableHitElement
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If

        ' Same two-grade normalization as ZVX. Anything other than "C20/25" is queried as
        ' "C25/30", and the shared property keeps that value.
        If Concrete = "C20/25" Then
            Concrete = "C20/25"
        Else
            Concrete = "C25/30"
        End If
        Dim isCorner As Boolean = False
        Dim direction As String = Nothing
        Dim bears As IBearingProperties = Nothing
        If m_dataArgs IsNot Nothing Then
            isCorner = m_dataArgs.IsCorner
            direction = m_dataArgs.Direction
            bears = m_dataArgs.BearingProperties
        End If
        ' Parameter.Create receives v_min before v_max, which is the reverse of this method's own
        ' parameter order.
        Dim parameter = Zdx.Parameter.Create(l, h, insulatingWidth, v_min, v_max, staticForces, loadFactor, nomC, incTopCoverConstructive, bears, MyBase.DataElementFactory, DataElementFactory,
                                             MaximumUtilization, resistanceCalculationHeightOffsetOD, Position.Geometry.GeometryCase, Position.GeneralStatements.SlabType, Concrete, ConcreteSlab,
                                             m_MIN_ShearBarDs, isCorner, direction, m_ShearReinforcementAngleProvider, elementConditions)
        parameter.ShearbarDiameterNameConvert = AddressOf ConvertToShearbarDiameterNamePart
        Return GetHit2ElementZDXLegacy(parameter)
    End Function

    ''' <summary>
    ''' Direct ZDX search with length 333 or 1000 and the unreduced height, followed by the
    ''' 1000/500/250 length rule.
    ''' </summary>
    Protected Function SearchZdxElement(parameter As Zdx.Parameter) As ISelectableHitElement
        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        Dim resistances = m_hitSearch.GetResistancesZdx(Concrete, parameter.insulatingWidth, parameter.h, l, parameter.v_min, parameter.v_max, m_fallback.EnableFallback).ToList

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If

        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If

        Return SelectedElementFactories.GetFactory("ZDX").Create(resistances, parameter)
    End Function

    ''' <summary>
    ''' Legacy ZDX path. Both moment slots are 0, v_max fills the first shear slot and v_min the
    ''' second. The height is not reduced by nomC.
    ''' </summary>
    Protected Overridable Function GetHit2ElementZDXLegacy(parameter As Zdx.Parameter) As ISelectableHitElement

        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        Dim resistances = GetHit2Elements("ZDX", parameter.h, l, 0, 0, parameter.v_max, parameter.v_min, parameter.insulatingWidth, parameter.elementConditions)

        ' Same fallback pool rule as ZVX: the pool is queried only when some row is flagged
        ' Is1_3VRdStatisfied.
        Dim fallbackResistances As IEnumerable(Of Hit2Resistance) = Nothing
        If resistances.Any(Function(e) e.Is1_3VRdStatisfied) Then
            fallbackResistances = GetHit2Elements("ZDX", parameter.h, l, 0, 0, parameter.v_max, parameter.v_min, parameter.insulatingWidth, True, parameter.elementConditions)
        End If

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        Else
            ' Lets the factory swap a flagged row for its fallback twin. Unflagged rows pass
            ' through unchanged.
            parameter.FallbackProvider = Function(resistance As Hit2Resistance) As IHitResistance
                                             Return ConvertToInterface(GetFallbackElement(resistance, fallbackResistances))
                                         End Function
            Return SelectedElementFactories.GetFactory("ZDX").Create(resistances, parameter)
        End If

    End Function

    ''' <summary>
    ''' Builds the DD parameter. Corner, direction and bearing come from m_dataArgs, and unlike ZVX
    ''' and ZDX no concrete grade is passed in.
    ''' </summary>
    Protected Overridable Function GetHit2ElementDD(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m_1 As Double, m_2 As Double, v_1 As Double, v_2 As Double, staticForces As IStaticForces, loadFactor As Double,
                                                    nomC As Double, incTopCoverConstructive As Integer) As ISelectableHitElement
        Dim isCorner As Boolean = False
        Dim direction As String = Nothing
        Dim bears As IBearingProperties = Nothing
        If m_dataArgs IsNot Nothing Then
            isCorner = m_dataArgs.IsCorner
            direction = m_dataArgs.Direction
            bears = m_dataArgs.BearingProperties
        End If
        Dim parameter = Dd.Parameter.Create(l, h, insulatingWidth, m_1, m_2, v_1, v_2, staticForces, loadFactor, nomC, incTopCoverConstructive, bears, MyBase.DataElementFactory, DataElementFactory,
                                            MaximumUtilization, resistanceCalculationHeightOffsetOD, Position.Geometry.GeometryCase, Position.GeneralStatements.SlabType, ConcreteSlab,
                                            m_MIN_ShearBarDs, isCorner, direction)
        parameter.ShearbarDiameterNameConvert = AddressOf ConvertToShearbarDiameterNamePart
        Return GetHit2ElementDDLegacy(parameter)
    End Function

    ''' <summary>
    ''' Direct DD search at effective height h - nomC and length 1000, followed by the 1000/500/250
    ''' length rule.
    ''' </summary>
    Protected Function SearchDdElement(parameter As Dd.Parameter) As ISelectableHitElement
        Dim resistances = m_hitSearch.GetResistancesDd(Concrete, parameter.insulatingWidth, parameter.h - parameter.nomC, 1000, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2).ToList
        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If
        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If
        Return SelectedElementFactories.GetFactory("DD").Create(resistances, parameter)
    End Function

    ''' <summary>
    ''' Legacy DD path at effective height h - nomC and fixed length 1000. For example h = 250 and
    ''' nomC = 35 query height 215.
    ''' </summary>
    Protected Overridable Function GetHit2ElementDDLegacy(parameter As Dd.Parameter) As ISelectableHitElement
        Dim resistances = GetHit2Elements("DD", parameter.h - parameter.nomC, 1000, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth)

        Dim fallbackResistance As IEnumerable(Of Hit2Resistance) = Nothing
        ' The second query, with fallback enabled, repeats the same criteria. It runs only when
        ' some row is flagged, and it feeds the fallback provider below.
        If resistances.Any(Function(e) e.Is1_3VRdStatisfied) Then
            fallbackResistance = GetHit2Elements("DD", parameter.h - parameter.nomC, 1000, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth, True)
        End If

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        Else
            parameter.FallbackProvider = Function(resistance As Hit2Resistance) As IHitResistance
                                             Return ConvertToInterface(GetFallbackElement(resistance, fallbackResistance))
                                         End Function
            Return SelectedElementFactories.GetFactory("DD").Create(resistances, parameter)
        End If
    End Function

    ''' <summary>
    ''' Builds the DDL parameter. Unlike DD, it reads the corner data from dataArgs, so with no data
    ''' arguments the corner flag defaults to False and the direction to Nothing.
    ''' </summary>
    Protected Overridable Function GetHit2ElementDDL(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m_1 As Double, m_2 As Double, v_1 As Double, v_2 As Double, staticForces As IStaticForces, loadFactor As Double,
                                                     nomC As Double, incTopCoverConstructive As Integer) As ISelectableHitElement

        Dim parameter = Ddl.Parameter.Create(l, h, insulatingWidth, m_1, m_2, v_1, v_2, staticForces, loadFactor, nomC, incTopCoverConstructive, dataArgs?.BearingProperties, MyBase.DataElementFactory, DataElementFactory,
                                             MaximumUtilization, resistanceCalculationHeightOffsetOD, Position.Geometry.GeometryCase, Position.GeneralStatements.SlabType, ConcreteSlab,
                                             m_MIN_ShearBarDs, If(dataArgs?.IsCorner, False), dataArgs?.Direction)
        parameter.ShearbarDiameterNameConvert = AddressOf ConvertToShearbarDiameterNamePart


        Return GetHit2ElementDDLLegacy(parameter)
    End Function

    ''' <summary>
    ''' Direct DDL search at h - nomC, with length 333 or 1000 and the current fallback flag,
    ''' followed by the 1000/500/250 length rule.
    ''' </summary>
    Protected Function SearchDdlElement(parameter As Ddl.Parameter) As ISelectableHitElement
        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        Dim resistances = m_hitSearch.GetResistancesDdl(Concrete, parameter.insulatingWidth, parameter.h - parameter.nomC, l, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, m_fallback.EnableFallback)

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If

        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If

        Return SelectedElementFactories.GetFactory("DDL").Create(resistances, parameter)
    End Function

    ''' <summary>
    ''' Legacy DDL path. The rows are chosen at length 333 when l is 333, otherwise at 1000, with
    ''' effective height h - nomC.
    ''' </summary>
    Protected Overridable Function GetHit2ElementDDLLegacy(parameter As Ddl.Parameter) As ISelectableHitElement
        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        Dim resistances = GetHit2Elements("DDL", parameter.h - parameter.nomC, l, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth)

        Dim fallbackResistance As IEnumerable(Of Hit2Resistance) = Nothing
        ' The fallback pool is fetched only when some row needs the 1/3 VRd check, which matches
        ' the rows GetFallbackElement looks up.
        If resistances.Any(Function(e) e.Is1_3VRdStatisfied) Then
            fallbackResistance = GetHit2Elements("DDL", parameter.h - parameter.nomC, l, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth, True)
        End If

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        Else
            parameter.FallbackProvider = Function(resistance As Hit2Resistance) As IHitResistance
                                             Return ConvertToInterface(GetFallbackElement(resistance, fallbackResistance))
                                         End Function
            Return SelectedElementFactories.GetFactory("DDL").Create(resistances, parameter)
        End If
    End Function


    ''' <summary>
    ''' Builds the DVL parameter like DDL, but first honours the caller's exclusion list.
    ''' </summary>
    Protected Overridable Function GetHit2ElementDVL(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m_1 As Double, m_2 As Double, v_1 As Double, v_2 As Double, staticForces As IStaticForces, loadFactor As Double,
                                                     nomC As Double, incTopCoverConstructive As Integer) As ISelectableHitElement

        ' The match is exact and case-sensitive, so only the literal "DVL" in ExcludedElementTypes
        ' suppresses this type.
        If dataArgs IsNot Nothing AndAlso dataArgs.ExcludedElementTypes.Any(Function(n) n.Equals("DVL")) Then
            Return Nothing
        End If

        Dim parameter = Dvl.Parameter.Create(l, h, insulatingWidth, m_1, m_2, v_1, v_2, staticForces, loadFactor, nomC, incTopCoverConstructive, dataArgs?.BearingProperties, MyBase.DataElementFactory, DataElementFactory,
                                              MaximumUtilization, resistanceCalculationHeightOffsetOD, Position.Geometry.GeometryCase, Position.GeneralStatements.SlabType, ConcreteSlab,
                                              m_MIN_ShearBarDs, If(dataArgs?.IsCorner, False), dataArgs?.Direction)
        parameter.ShearbarDiameterNameConvert = AddressOf ConvertToShearbarDiameterNamePart
        Return GetHit2ElementDVLLegacy(parameter)
    End Function

    ''' <summary>
    ''' Direct DVL search at h - nomC, with length 333 or 1000 and the current fallback flag,
    ''' followed by the 1000/500/250 length rule.
    ''' </summary>
    Protected Function SearchDvlElement(parameter As Dvl.Parameter) As ISelectableHitElement
        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        Dim resistances = m_hitSearch.GetResistancesDvl(Concrete, parameter.insulatingWidth, parameter.h - parameter.nomC, l, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, m_fallback.EnableFallback)

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        End If

        If (System.Math.Abs(parameter.l - 1000) > 0.001) And (System.Math.Abs(parameter.l - 500) > 0.001) And (System.Math.Abs(parameter.l - 250) > 0.001) Then
            Return Nothing
        End If

        Return SelectedElementFactories.GetFactory("DVL").Create(resistances, parameter)
    End Function

    ''' <summary>
    ''' Legacy DVL path, following the same length and fallback-pool rules as the legacy DDL path.
    ''' </summary>
    Protected Overridable Function GetHit2ElementDVLLegacy(parameter As Dvl.Parameter) As ISelectableHitElement

        Dim l As Integer = 1000
        If System.Math.Abs(parameter.l - 333) < 0.001 Then
            l = 333
        End If

        Dim resistances = GetHit2Elements("DVL", parameter.h - parameter.nomC, l, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth)

        Dim fallbackResistance As IEnumerable(Of Hit2Resistance) = Nothing
        If resistances.Any(Function(e) e.Is1_3VRdStatisfied) Then
            fallbackResistance = GetHit2Elements("DVL", parameter.h - parameter.nomC, l, parameter.m_1, parameter.m_2, parameter.v_1, parameter.v_2, parameter.insulatingWidth, True)
        End If

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        Else
            parameter.FallbackProvider = Function(resistance As Hit2Resistance) As IHitResistance
                                             Return ConvertToInterface(GetFallbackElement(resistance, fallbackResistance))
                                         End Function
            Return SelectedElementFactories.GetFactory("DVL").Create(resistances, parameter)
        End If
    End Function
    ''' <summary>
    ''' Created once in the constructor and shared by every MVXL, ZVX and ZDX parameter that this
    ''' object builds.
    ''' </summary>
    Private m_ShearReinforcementAngleProvider As ShearReinforcementAngleProvider
    ''' <summary>
    ''' Minimum shear bar diameter passed into the ZVX, ZDX, DD, DDL and DVL parameters. It starts
    ''' at 0 and is not assigned elsewhere in this class.
    ''' </summary>
    Protected m_MIN_ShearBarDs As Double = 0

    ' Hier wird das FK Element gemäss der übergebenen Argumente erstellt.
    Protected Function GetHit2FK(args As IHIT2FKDataArguments) As ISelectableHitElement
        ' FK elements are not searched. Exactly one element is built from the arguments and
        ' becomes both the only list entry and the selection.
        Dim selElement = New SelectedHitElement(Of HIT.Contract.IHit2Element)

        ' Corner elements carry the rotation from the arguments, straight ones do not.
        Dim element = If(args.IsCorner, New Hit2CornerElement(args.Rotation), New Hit2Element())
        element.h = args.Height
        element.Length = args.Length
        element.MainType = "FK"

        If args.IsCorner Then
            ' The height is written in centimetres with two digits. For h = 200 the name part is
            ' "FK-20-COR" for a corner and "FK-20-100" for a straight element of length 1000.
            element.Type = String.Format("HIT-{0} FK-{1:00}-COR", args.InsulatingWidth, element.h / 10)
        Else
            element.Type = String.Format("HIT-{0} FK-{1:00}-{2:000}", args.InsulatingWidth, element.h / 10, element.Length / 10)
        End If

        selElement.ElementList.Add(element)
        selElement.Element = element

        ' Catalogue data is attached only when a base factory exists, and it is looked up by the
        ' generated type name.
        If Object.ReferenceEquals(MyBase.DataElementFactory, Nothing) = False Then
            element.Data = MyBase.DataElementFactory.GetElement(element.Type)
        End If

        Return selElement
    End Function

    ''' <summary>
    ''' Builds one HT element per resistance row. The forces are read from dataArgs, not from args.
    ''' Both are the same object when this is called from GetSelectableElementRun.
    ''' </summary>
    Protected Function GetHit2ElementHT(args As IHIT2DataArguments) As ISelectableHitElement
        Dim staticForces = CType(dataArgs.StaticForces, IHTForces)

        ' The forces are converted to kN and kNm before the query, matching the units of the
        ' returned HRd and MRd values.
        Dim resistances = GetHtResistances(args.InsulatingWidth, Concrete, args.h, args.nomC, staticForces.HSd_parallel.Value(Measurement.Pointload.kN), staticForces.HSd_perpendicular.Value(Measurement.Pointload.kN), staticForces.MSd.Value(Measurement.PointMoment.kNm))

        Dim SelectedElement = New SelectedHitElement(Of IHTElement)()

        For Each resistance In resistances
            Dim element = New HTElement()
            element.h = args.h
            ' The element length depends only on the insulation width: 100 for HP, 150 for any
            ' other width.
            element.Length = CInt(IIf(args.InsulatingWidth = EInsulatingWidth.HP, 100, 150))
            element.MainType = "HT"

            element.HRdParallel.Value(Measurement.Pointload.kN) = resistance.HRdParallel
            element.HRdPerpendicular.Value(Measurement.Pointload.kN) = resistance.HRdPerpendicular
            element.MRd.Value(Measurement.PointMoment.kNm) = resistance.MRd
            element.StaticForces = staticForces
            ' The name is built from the row name, the height in centimetres and the length in
            ' centimetres. For example h = 200 and length 150 give the suffix "-20-015".
            element.Type = String.Format("{0}-{1:00}-{2:000}", resistance.ElementName, element.h / 10, element.Length / 10)
            ' Bearings with any height offset add "-SK". This is appended before the data lookup,
            ' so the catalogue entry is found under the suffixed name.
            If dataArgs IsNot Nothing AndAlso dataArgs.BearingProperties IsNot Nothing AndAlso dataArgs.BearingProperties.HightOffsetType <> HeightOffsetType.NoHeightOffset Then
                element.Type &= "-SK"
            End If
            SelectedElement.ElementList.Add(element)

            If Object.ReferenceEquals(MyBase.DataElementFactory, Nothing) = False Then
                element.Data = MyBase.DataElementFactory.GetElement(element.Type)
            End If

            ' Article number and weight are set after Data, from the final type name.
            SetArticleNumberWeight(element)
        Next

        ' The first row becomes the default choice. With no rows the method returns Nothing
        ' instead of an empty selection.
        If SelectedElement.ElementList.Count > 0 Then
            SelectedElement.Element = SelectedElement.ElementList(0)
        Else
            SelectedElement = Nothing
        End If
        Return SelectedElement
    End Function

    ''' <summary>
    ''' Builds one SC element per resistance row, in the SZV, SMV, SDV order produced by
    ''' GetScResistances. The first entry becomes the default selection.
    ''' </summary>
    Protected Function GetHit2ElementSC(args As IHIT2DataArguments) As ISelectableHitElement
        Dim staticForces = CType(dataArgs.StaticForces, IScForces)
        Dim resistances = GetScResistances(args.InsulatingWidth, Concrete, args.h, args.nomC, staticForces.Section, staticForces.maxVEd.Value(Measurement.Pointload.kN), staticForces.minMEd.Value(Measurement.PointMoment.kNm), staticForces.maxMEd.Value(Measurement.PointMoment.kNm))

        If resistances Is Nothing OrElse resistances.Count = 0 Then
            Return Nothing
        Else
            Dim SelectedElement = New SelectedHitElement(Of IScElement)

            For Each resistance In resistances
                Dim element = New SCElement()
                element.h = args.h
                ' SC elements have a fixed length of 250, and their type is the row name
                ' unchanged. No catalogue data is attached.
                element.Length = 250
                element.MainType = "SC"


                ' The section resistances become the allowed positive shear and the negative and
                ' positive moments that the element is checked against.
                element.allow_Vplus.Value(Measurement.Pointload.kN) = resistance.Section.Vrd
                element.allow_Mminus.Value(Measurement.PointMoment.kNm) = resistance.Section.Mrd_Minus
                element.allow_Mplus.Value(Measurement.PointMoment.kNm) = resistance.Section.Mrd_Plus
                element.StaticForces = staticForces
                element.Type = resistance.ElementName

                SelectedElement.ElementList.Add(element)

                SetArticleNumberWeight(element)
            Next

            If SelectedElement.ElementList.Count > 0 Then
                SelectedElement.Element = SelectedElement.ElementList(0)
            Else
                SelectedElement = Nothing
            End If
            Return SelectedElement
        End If
    End Function

    ''' <summary>
    ''' TA elements are not searched. One element is built, named after the static forces, with its
    ''' length taken from dataArgs.
    ''' </summary>
    Protected Function GetHit2ElementTA(args As IHIT2DataArguments) As ISelectableHitElement
        Dim staticForces = CType(dataArgs.StaticForces, ITAForces)
        Dim selectedElement = New SelectedHitElement(Of ITAElement)()
        Dim element = New TAElement()
        element.h = args.h
        element.Length = dataArgs.length
        element.MainType = "TA"
        element.Type = staticForces.Name
        selectedElement.ElementList.Add(element)
        SetArticleNumberWeight(element)

        If selectedElement.ElementList.Count > 0 Then
            selectedElement.Element = selectedElement.ElementList(0)
        Else
            selectedElement = Nothing
        End If
        Return selectedElement
    End Function

    ''' <summary>
    ''' Holds the HIT2 arguments from the latest GetSelectableElement call, or Nothing.
    ''' ElementFilter and the ZVX, ZDX and DD builders read it.
    ''' </summary>
    Private m_dataArgs As IHIT2DataArguments
    ''' <summary>
    ''' Returns True on the first wished pattern that matches anywhere in the name. The patterns are
    ''' regular expressions and are not anchored, so "ZV" also matches inside a longer type name.
    ''' </summary>
    Private Function CheckWishElementHIT2Typs(elementName As String) As Boolean
        For Each pattern In m_dataArgs.WishElementHIT2Typs
            If Text.RegularExpressions.Regex.Match(elementName, pattern).Success Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' ByRef lets the filter replace the caller's selection with Nothing when no element survives.
    ''' Without a non-empty wish list the selection is left untouched.
    ''' </summary>
    Private Sub ElementFilter(ByRef element As ISelectableHitElement)
        If element IsNot Nothing AndAlso m_dataArgs IsNot Nothing AndAlso m_dataArgs.WishElementHIT2Typs IsNot Nothing AndAlso m_dataArgs.WishElementHIT2Typs.Count > 0 Then
            ' ToList materializes the survivors before the list is cleared, so clearing
            ' ElementList below does not empty this copy.
            Dim AllowedElementList = element.ElementList.Where(Function(n) CheckWishElementHIT2Typs(n.Type)).ToList
            If AllowedElementList Is Nothing OrElse AllowedElementList.Count = 0 Then
                element = Nothing
            Else
                element.ElementList.Clear()
                element.ElementList.AddRange(AllowedElementList)
                ' If the current choice was filtered out, the first surviving element becomes the
                ' new choice. Otherwise the user's choice is kept.
                If Not AllowedElementList.Contains(element.Element) Then
                    element.Element = element.ElementList(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entry point for a search. It stores the arguments, runs the search once without fallback,
    ''' filters by wished types, optionally retries with fallback, then attaches prices and thermal
    ''' values to whatever is left.
    ''' </summary>
    Public Overrides Function GetSelectableElement(args As IHITDataArguments) As ISelectableHitElement

        If TypeOf args Is IHIT2DataArguments Then
            m_dataArgs = CType(args, IHIT2DataArguments)
        Else
            m_dataArgs = Nothing
        End If

        ' Reset on every call, so that a fallback retry from a previous search does not widen this
        ' one.
        m_fallback.EnableFallback = False

        Dim LocalelementValue As ISelectableHitElement = GetSelectableElementRun(args)
        ElementFilter(LocalelementValue)
        If LocalelementValue Is Nothing OrElse LocalelementValue.ElementList.Count < 1 Then
            ' The second run happens only when the first run left nothing and the position is set
            ' to design code "NL HIT2" without the 1/3 VRd requirement. The flag stays True until
            ' the next call.
            If Position.GeneralStatements.Statisfy1_3Vrd = False AndAlso Position.GeneralStatements.DesignCode = "NL HIT2" Then
                m_fallback.EnableFallback = True
                LocalelementValue = GetSelectableElementRun(args)
                ElementFilter(LocalelementValue)
            End If
        End If

        ' Both steps accept Nothing, so a failed search still returns cleanly.
        GetCosts(LocalelementValue)
        GetBuildingPhysics(LocalelementValue)
        Return LocalelementValue
    End Function

    ''' <summary>
    ''' Only elements of type Hit2Element receive a price. Other element classes in the list are
    ''' skipped.
    ''' </summary>
    Private Sub GetCosts(selectableElement As ISelectableHitElement)
        If selectableElement IsNot Nothing Then
            Dim allElement = selectableElement.ElementList.OfType(Of Hit2Element)().ToList()
            allElement.ForEach(Sub(n)
                                   n.Costs.Price = PriceFactory.GetPrice(n)
                               End Sub)
        End If
    End Sub
    ''' <summary>
    ''' Sets the equivalent thermal conductivity and thermal resistance on each Hit2Element. Other
    ''' element classes are skipped.
    ''' </summary>
    Private Sub GetBuildingPhysics(selectableElement As ISelectableHitElement)
        If selectableElement IsNot Nothing Then
            Dim allElement = selectableElement.ElementList.OfType(Of Hit2Element)().ToList()
            allElement.ForEach(Sub(n)
                                   Dim lambdeEq = ThermalInsulationValueFactory.getLambdaEqTi(n)
                                   Dim reQ = ThermalInsulationValueFactory.getReq(n)
                                   n.BuildingPhysics.ThermalConductivity_Lamda = lambdeEq
                                   n.BuildingPhysics.ThermalResistance_R = reQ
                               End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the element family from the kind of static forces. Line forces are split into five
    ''' cases by the signs of the moments and shears, and HT, SC and TA forces go to their own
    ''' builders. FK arguments are handled after that. Anything that matches no case returns
    ''' Nothing.
    ''' </summary>
    Protected Overridable Function GetSelectableElementRun(args As IHITDataArguments) As ISelectableHitElement

        If TypeOf args Is IHIT2DataArguments Then
            dataArgs = CType(args, IHIT2DataArguments)
            Dim elementConditions As List(Of IDictionary(Of String, String)) = Nothing

            ' 确定是哪种结构
            If TypeOf dataArgs.StaticForces Is IHit2StaticForcesLine Then
                ' All sign tests below use ValueSI, while the loads passed on are converted to
                ' kNm/m and kN/m and multiplied by the load factor.
                Dim line = CType(dataArgs.StaticForces, IHit2StaticForcesLine)

                ' Case: at least one moment is non-zero, both moments are hogging (<= 0) with
                ' non-negative associated shear, and both shears are non-negative with
                ' non-positive associated moment. MVX, MVXL, DD, DVL and DDL are tried, and their
                ' results are merged.
                If (line.maxM.ValueSI <> 0 Or line.minM.ValueSI <> 0) And line.maxM.ValueSI <= 0 And line.assV_maxM.ValueSI >= 0 And line.minM.ValueSI <= 0 And line.assV_minM.ValueSI >= 0 And line.maxV.ValueSI >= 0 And line.assM_maxV.ValueSI <= 0 And line.minV.ValueSI >= 0 And line.assM_minV.ValueSI <= 0 Then
                    ' Example: maxM = -20 kNm/m with load factor 1.35 gives -27, passed as m_1.
                    ' The sign is kept in this case.
                    Dim maxM As Double = line.maxM.Value(Measurement.LineMoment.kNm_m) * dataArgs.LoadFactor
                    Dim minM As Double = line.minM.Value(Measurement.LineMoment.kNm_m) * dataArgs.LoadFactor
                    Dim maxV As Double = line.maxV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor
                    Dim minV As Double = line.minV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor

                    ' The last argument is the top cover increment, CInt(cv - nomC). For example
                    ' cv = 35 and nomC = 20 give 15. CInt rounds halves to even.
                    Dim mvList = GetHit2ElementMVX(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    Dim mvlList = GetHit2ElementMVXL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))


                    ' Merge rule: the first non-Nothing result becomes the container, and later
                    ' results only add their elements. The default choice therefore comes from the
                    ' earliest type that found something. The cast assumes the container is a
                    ' SelectedHitElement of IHit2Element.
                    If mvList IsNot Nothing Then
                        If mvlList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In mvlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = mvlList
                    End If

                    Dim ddList As ISelectableHitElement
                    ' Corner elements along direction X get a top cover increment of 0, and all
                    ' others get cv - nomC. The same rule is repeated for DVL and DDL.
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        ddList = GetHit2ElementDD(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        ddList = GetHit2ElementDD(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If
                    If mvList IsNot Nothing Then
                        If ddList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In ddList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = ddList
                    End If

                    Dim dvlList As ISelectableHitElement
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        dvlList = GetHit2ElementDVL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        dvlList = GetHit2ElementDVL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If


                    If mvList IsNot Nothing Then
                        If dvlList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In dvlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = dvlList
                    End If

                    Dim ddlList As ISelectableHitElement
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        ddlList = GetHit2ElementDDL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        ddlList = GetHit2ElementDDL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If

                    If mvList IsNot Nothing Then
                        If ddlList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In ddlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = ddlList
                    End If

                    ' Returns Nothing only when all five types found nothing.
                    Return mvList

                ElseIf (line.maxM.ValueSI <= 0 And line.minM.ValueSI < 0) Then ' 正负弯矩
                    ' Case: both moments are at most zero and minM is strictly negative, but the
                    ' shear conditions of the previous case fail. The same five types are tried
                    ' with signed values, and the same merge order is used.
                    Dim maxM As Double = line.maxM.Value(Measurement.LineMoment.kNm_m) * dataArgs.LoadFactor
                    Dim minM As Double = line.minM.Value(Measurement.LineMoment.kNm_m) * dataArgs.LoadFactor
                    Dim maxV As Double = line.maxV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor
                    Dim minV As Double = line.minV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor

                    ' The arguments are identical to the first case. The two branches differ only
                    ' in which sign combinations reach them.
                    Dim mvList = GetHit2ElementMVX(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    Dim mvlList = GetHit2ElementMVXL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))


                    If mvList IsNot Nothing Then
                        If mvlList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In mvlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = mvlList
                    End If

                    Dim ddList As ISelectableHitElement
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        ddList = GetHit2ElementDD(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        ddList = GetHit2ElementDD(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If

                    If mvList IsNot Nothing Then
                        If ddList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In ddList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = ddList
                    End If

                    Dim dvlList As ISelectableHitElement
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        dvlList = GetHit2ElementDVL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        dvlList = GetHit2ElementDVL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If

                    If mvList IsNot Nothing Then
                        If dvlList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In dvlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = dvlList
                    End If

                    Dim ddlList As ISelectableHitElement
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        ddlList = GetHit2ElementDDL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        ddlList = GetHit2ElementDDL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If

                    If mvList IsNot Nothing Then
                        If ddlList IsNot Nothing Then
                            Dim sel = CType(mvList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In ddlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        mvList = ddlList
                    End If

                    Return mvList

                    'a2_11（2018） 
                ElseIf System.Math.Abs(line.maxM.ValueSI) < 0.0001 And System.Math.Abs(line.minM.ValueSI) < 0.0001 And line.maxV.ValueSI >= 0 And line.assM_maxV.ValueSI <= 0 And line.minV.ValueSI >= 0 And line.assM_minV.ValueSI <= 0 Then
                    ' Case: both moments are practically zero (below 0.0001 in SI), and the shears
                    ' are non-negative with non-positive associated moments. ZVX is selected for
                    ' the larger shear.
                    Dim m As Double = 0
                    ' Example: maxV = 40, minV = 25 and load factor 1.35 give v = 54 kN/m, with m
                    ' = 0.
                    Dim v = System.Math.Max(line.maxV.Value(Measurement.Lineload.kN_m), line.minV.Value(Measurement.Lineload.kN_m)) * dataArgs.LoadFactor

                    Return GetHit2ElementZVX(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, m, v, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC), elementConditions)

                    'a2_11_B (2018)
                ElseIf System.Math.Abs(line.maxM.ValueSI) < 0.0001 And System.Math.Abs(line.minM.ValueSI) < 0.0001 And line.minV.ValueSI <= 0 Then
                    ' Case: both moments are practically zero and minV is zero or negative. ZDX is
                    ' selected with both shears, which keep their signs.
                    Dim maxV As Double = line.maxV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor
                    Dim minV As Double = line.minV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor

                    Return GetHit2ElementZDX(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC), elementConditions)

                ElseIf System.Math.Sign(line.maxM.ValueSI) <> System.Math.Sign(line.minM.ValueSI) OrElse Not (System.Math.Abs(line.maxM.ValueSI) < 0.0001 And System.Math.Abs(line.minM.ValueSI) < 0.0001) And (line.maxM.ValueSI >= 0 And line.minM.ValueSI >= 0) Then
                    ' Case: the moment signs differ (for example maxM = +10 and minM = -5), or the
                    ' moments are not both practically zero and both are non-negative. Only DD,
                    ' DVL and DDL are tried, with absolute values.
                    Dim maxM = System.Math.Abs(line.maxM.Value(Measurement.LineMoment.kNm_m) * dataArgs.LoadFactor) '繞度不需要 
                    Dim minM = System.Math.Abs(line.minM.Value(Measurement.LineMoment.kNm_m) * dataArgs.LoadFactor) '繞度不需要 
                    Dim maxV = System.Math.Abs(line.maxV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor) '繞度不需要 
                    Dim minV = System.Math.Abs(line.minV.Value(Measurement.Lineload.kN_m) * dataArgs.LoadFactor) '繞度不需要 


                    ' In this case DD gets the cv - nomC increment even for corners, while DVL and
                    ' DDL still use 0 for corners along X.
                    Dim ddList = GetHit2ElementDD(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    Dim dvlList As ISelectableHitElement
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        dvlList = GetHit2ElementDVL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        dvlList = GetHit2ElementDVL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If


                    ' Same merge rule as above, with the DD result as the preferred container.
                    If ddList IsNot Nothing Then
                        If dvlList IsNot Nothing Then
                            Dim sel = CType(ddList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In dvlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        ddList = dvlList
                    End If

                    Dim ddlList As ISelectableHitElement
                    If dataArgs.IsCorner AndAlso dataArgs.Direction.ToUpper.Equals("X") Then
                        ddlList = GetHit2ElementDDL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, 0)
                    Else
                        ddlList = GetHit2ElementDDL(dataArgs.length, dataArgs.h, dataArgs.InsulatingWidth, maxM, minM, maxV, minV, line, dataArgs.LoadFactor, dataArgs.nomC, CInt(dataArgs.cv - dataArgs.nomC))
                    End If

                    If ddList IsNot Nothing Then
                        If ddlList IsNot Nothing Then
                            Dim sel = CType(ddList, SelectedHitElement(Of HIT.Contract.IHit2Element))
                            For Each e As IHit2Element In ddlList.ElementList
                                sel.ElementList.Add(e)
                            Next
                        End If
                    Else
                        ddList = ddlList
                    End If

                    ' Line forces that match none of the five cases fall through to the FK check
                    ' below.
                    Return ddList
                End If

            ElseIf TypeOf dataArgs.StaticForces Is IHTForces Then
                ' HT, SC and TA forces each produce their own element family, and these results
                ' are not merged with the others.
                Return GetHit2ElementHT(dataArgs)
            ElseIf TypeOf dataArgs.StaticForces Is IScForces Then
                Return GetHit2ElementSC(dataArgs)
            ElseIf TypeOf dataArgs.StaticForces Is ITAForces Then
                Return GetHit2ElementTA(dataArgs)
            End If

        Else
            ' Clearing this keeps MaximumUtilization and the DDL and DVL builders from using the
            ' arguments of an earlier call.
            dataArgs = Nothing
        End If

        ' Check for FK elements

        If TypeOf args Is IHIT2FKDataArguments Then
            ' Reached only when the HIT2 branches above returned nothing. FK arguments then yield
            ' one generated element.
            Return GetHit2FK(CType(args, IHIT2FKDataArguments))
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills one predicate builder per condition set with the type, geometry, concrete, insulation
    ''' width and forces, and returns the result of the first builder for which PocoFallback gives a
    ''' sequence. When none does, an empty array is returned, so callers can test Count without a
    ''' null check.
    ''' </summary>
    Protected Function GetHit2Elements(elementType As String, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double, insulatingWidth As EInsulatingWidth, Optional conditions As List(Of IDictionary(Of String, String)) = Nothing) As IEnumerable(Of Hit2Resistance)
        Dim b = CreatePredicateBuilders(conditions)

        For Each builder In b
            builder.MainType = elementType
            builder.Height = height
            builder.Length = length
            ' Concrete is read at call time, so the normalization done by the ZVX and ZDX paths
            ' affects these queries.
            builder.Concrete = Concrete
            builder.InsulatingWidth = insulatingWidth
            builder.M1 = m1
            builder.M2 = m2
            builder.V1 = v1
            builder.V2 = v2

            Dim resultElements = m_fallback.GetElements(builder)

            If Object.ReferenceEquals(resultElements, Nothing) = False AndAlso Object.ReferenceEquals(resultElements.DefaultIfEmpty(), Nothing) = False Then
                Return resultElements
            End If
        Next
        Return {}
    End Function

    ''' <summary>
    ''' Same as the overload above, but the fallback flag is passed explicitly to PocoFallback. The
    ''' legacy paths use it with True to fetch the fallback pool.
    ''' </summary>
    Protected Function GetHit2Elements(elementType As String, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double, insulatingWidth As EInsulatingWidth, enableFallback As Boolean, Optional conditions As List(Of IDictionary(Of String, String)) = Nothing) As IEnumerable(Of Hit2Resistance)
        Dim b = CreatePredicateBuilders(conditions)

        For Each builder In b
            builder.MainType = elementType
            builder.Height = height
            builder.Length = length
            builder.Concrete = Concrete
            builder.InsulatingWidth = insulatingWidth
            builder.M1 = m1
            builder.M2 = m2
            builder.V1 = v1
            builder.V2 = v2

            Dim resultElements = m_fallback.GetElements(builder, enableFallback)

            If Object.ReferenceEquals(resultElements, Nothing) = False AndAlso Object.ReferenceEquals(resultElements.DefaultIfEmpty(), Nothing) = False Then
                Return resultElements
            End If
        Next
        Return {}
    End Function

    ''' <summary>
    ''' Without conditions, a single unrestricted builder is returned. Otherwise there is one
    ''' builder per dictionary. A "CSB" value of "00" restricts the builder to CSB = 0, and any
    ''' other value leaves that criterion open.
    ''' </summary>
    Protected Function CreatePredicateBuilders(conditions As List(Of IDictionary(Of String, String))) As IEnumerable(Of PocoPredicateBuilder)
        If Object.ReferenceEquals(conditions, Nothing) OrElse Object.ReferenceEquals(conditions.DefaultIfEmpty(), Nothing) Then
            Return {New PocoPredicateBuilder()}
        End If

        Return conditions.ConvertAll(Function(dict As IDictionary(Of String, String))
                                         Dim t = New PocoPredicateBuilder()

                                         ' Each dictionary must contain the "CSB" key. The
                                         ' IDictionary indexer throws KeyNotFoundException when
                                         ' the key is missing.
                                         If String.Equals(dict("CSB"), "00") Then
                                             t.CSB = 0
                                         End If

                                         Return t
                                     End Function)
    End Function

    ''' <summary>
    ''' Decides whether a type name belongs to this design code by its catalogue entry. MVX needs a
    ''' 12 tension bar, MVXL needs a 12 tension bar and a shear bar, and DD, DDL, DVL, ZDX and ZVX
    ''' need a shear bar above 0. Unknown names and other main types give False.
    ''' </summary>
    Protected Function IsMatchHIT2(hitType As String) As Boolean
        ' The lookup uses the upper-cased name, so the check does not depend on letter case.
        hitType = hitType.ToUpper

        Dim dataElement As IHit2DataElement = CType(GetService(Of IHitDataBase)().DataElementFactory.GetElement(hitType), IHit2DataElement)

        If (Not (dataElement Is Nothing)) Then
            Select Case dataElement.MainType
                Case "MVX"
                    Return dataElement.TensionbarDiameter = 12.0
                Case "MVXL"
                    Return dataElement.TensionbarDiameter = 12.0 AndAlso dataElement.ShearbarDiameter > 0.0
                Case "DD", "DDL", "DVL"
                    Return dataElement.ShearbarDiameter > 0.0
                Case "ZDX"
                    Return dataElement.ShearbarDiameter > 0.0
                Case "ZVX"
                    Return dataElement.ShearbarDiameter > 0.0
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' Accepts the notation when it is a known element here, otherwise defers to the base rules.
    ''' </summary>
    Public Overrides Function ElementNotationIsMatch(hitType As String) As Boolean
        If IsMatchHIT2(hitType) Then
            Return True
        End If
        Return MyBase.ElementNotationIsMatch(hitType)
    End Function

    ''' <summary>
    ''' Rebuilds a single element from its type name. Geometry is read from the dash-separated
    ''' parts, a zero-load search is run for the catalogued main type, and the entry whose name
    ''' equals the given type is returned. When nothing matches exactly, the base class is asked.
    ''' </summary>
    Public Overrides Function GetElement(args As IHITDataArguments) As IHitElement

        If TypeOf args Is IHITTypeDataArguments AndAlso IsMatchHIT2(CType(args, IHITTypeDataArguments).Type) Then
            Dim hitType = CType(args, IHITTypeDataArguments).Type
            Dim arr = hitType.Split("-"c)
            Dim insulatingWidth = EInsulatingWidth.HP
            ' Any "SP" in the name selects the SP insulation width, and every other name is
            ' treated as HP.
            If hitType.Contains("SP") Then
                insulatingWidth = EInsulatingWidth.SP
            End If
            ' The fourth and fifth parts are centimetres, and the sixth is used as the concrete
            ' cover. For example parts "20", "100" and "3" give h = 200, l = 1000 and pos = 3.
            Dim h As Double = Convert.ToDouble(arr(3)) * 10
            Dim l As Double = Convert.ToDouble(arr(4)) * 10
            Dim pos As Double = Convert.ToDouble(arr(5))
            Dim sel As ISelectableHitElement = Nothing

            Dim dataElement As IHit2DataElement = CType(GetService(Of IHitDataBase)().DataElementFactory().GetElement(hitType), IHit2DataElement)
            ' The catalogue length replaces the length parsed from the name.
            l = dataElement.Length

            Select Case dataElement.MainType
                Case "MVX"
                    ' All forces are zero with load factor 1, so every element of that height and
                    ' length can appear in the list before the exact-name check below.
                    sel = GetHit2ElementMVX(l, h, insulatingWidth, 0, 0, 0, 0, Nothing, 1, pos, 0)
                Case "MVXL"
                    sel = GetHit2ElementMVXL(l, h, insulatingWidth, 0, 0, 0, 0, Nothing, 1, pos, 0)
                Case "ZVX"
                    sel = GetHit2ElementZVX(l, h, insulatingWidth, 0, 0, Nothing, 1, pos, 0)
                Case "DD"
                    sel = GetHit2ElementDD(l, h, insulatingWidth, 0, 0, 0, 0, Nothing, 1, pos, 0)
                Case "DDL"
                    sel = GetHit2ElementDDL(l, h, insulatingWidth, 0, 0, 0, 0, Nothing, 1, pos, 0)
                Case "DVL"
                    sel = GetHit2ElementDVL(l, h, insulatingWidth, 0, 0, 0, 0, Nothing, 1, pos, 0)
                Case "ZDX"
                    sel = GetHit2ElementZDX(l, h, insulatingWidth, 0, 0, Nothing, 1, pos, 0)
            End Select

            ' Pick the exact match from the list
            If (Not sel Is Nothing) Then
                For i = 0 To sel.ElementList.Count - 1
                    If sel.ElementList(i).Type = hitType Then
                        Return sel.ElementList(i)
                    End If
                Next
            End If
        End If
        Return MyBase.GetElement(args)
    End Function

    ''' <summary>
    ''' Returns the pre-camber for an element under moment med and cantilever length lk. FK, HT and
    ''' TA elements get 0, and elements that are not IHit2Element use the base rule.
    ''' </summary>
    Public Overrides Function GetPreCamper(hitElement As IHitElement, lk As Double, med As Double) As Double
        If hitElement.MainType = "FK" Or hitElement.MainType = "HT" Or hitElement.MainType = "TA" Then
            Return 0.0R
        End If

        Dim element = TryCast(hitElement, IHit2Element)
        If (element Is Nothing) Then
            Return MyBase.GetPreCamper(hitElement, lk, med)
        End If

        Dim dataElement = CType(GetService(Of IHitDataBase)().DataElementFactory().GetElement(hitElement.Type), IHit2DataElement)

        ' Tension bars are scaled to a 1000 length and rounded by CInt. For example 7 bars on a
        ' 250 element give 28.
        Dim tensionbars = CInt(dataElement.Tensionbars * 1000 / element.Length)

        ' The insulation parameter is 80 for HP elements and 120 for SP elements.
        Dim height As Double = 80
        If dataElement.InsulatingWidth = EInsulatingWidth.SP Then
            height = 120
        End If

        Dim coverConcrete = dataElement.ConcreteCover
        Dim dt As DataTable = Nothing
        Dim sql = "qryHIT2Camber"
        Dim cmd = New OleDbCommand(sql, conn)

        ' OleDb passes parameters by position, so the Add order below must match the parameter
        ' order of the stored query.
        cmd.CommandType = CommandType.StoredProcedure
        Dim pHeight = New OleDbParameter("@Height", OleDbType.VarChar)
        ' The height passed is the element height minus the catalogued concrete cover.
        pHeight.Value = element.h - coverConcrete
        cmd.Parameters.Add(pHeight)

        Dim pInsulatingWidth = New OleDbParameter("@InsulatingWidth", OleDbType.VarChar)
        pInsulatingWidth.Value = height
        cmd.Parameters.Add(pInsulatingWidth)

        Dim pTBCount = New OleDbParameter("@TBCount", OleDbType.VarChar)
        pTBCount.Value = tensionbars
        cmd.Parameters.Add(pTBCount)

        Dim pConcrete = New OleDbParameter("@Concrete", OleDbType.VarChar)

        ' Only two grades exist in the camber table. A strength above 20 maps to C25/30, while 20
        ' or an unrecognized name maps to C20/25.
        If GetConcrete_fck() > 20 Then
            pConcrete.Value = "C25/30"
        Else
            pConcrete.Value = "C20/25"
        End If
        cmd.Parameters.Add(pConcrete)

        Dim da = New OleDbDataAdapter(cmd)

        Dim ds As New DataSet()
        da.Fill(ds, "HIT2Camber")
        dt = ds.Tables("HIT2Camber")

        ' Zero rows, or more than one, give no camber instead of an arbitrary choice.
        If dt.Rows.Count <> 1 Then
            Return 0.0R
        End If

        'val maximal HIT camber
        Dim camber As Double = CDbl(dt.Rows(0)("Camber"))

        'change lk from m in cm
        Return camber * lk * 10 * System.Math.Abs(med / (0.524 * element.allow_Mminus))
    End Function

    ''' <summary>
    ''' Assigns article numbers from fixed substrings of the type, checked in order. Only the MV
    ''' types have separate "-ES" numbers, and everything else gets an empty article number. The
    ''' weight is reset to 0 in every case.
    ''' </summary>
    Protected Friend Shared Sub SetArticleNumberWeight(element As IHitElement)
        If element IsNot Nothing Then
            'article numbers and weight
            If element.Type.Contains("HIT-HP MV-") And Not (element.Type.Contains("-ES")) Then
                element.ArticleNumber = "0920.010"
            ElseIf element.Type.Contains("HIT-HP MV-") And element.Type.Contains("-ES") Then
                element.ArticleNumber = "0920.020"
            ElseIf element.Type.Contains("HIT-SP MV-") And Not (element.Type.Contains("-ES")) Then
                element.ArticleNumber = "0930.010"
            ElseIf element.Type.Contains("HIT-SP MV-") And element.Type.Contains("-ES") Then
                element.ArticleNumber = "0930.020"
            ElseIf element.Type.Contains("HIT-HP ZV-") And Not (element.Type.Contains("-ES")) Then
                element.ArticleNumber = "0920.070"
            ElseIf element.Type.Contains("HIT-SP ZV-") And Not (element.Type.Contains("-ES")) Then
                element.ArticleNumber = "0930.070"
            ElseIf element.Type.Contains("HIT-HP DD-") And Not (element.Type.Contains("-ES")) Then
                element.ArticleNumber = "0920.080"
            ElseIf element.Type.Contains("HIT-SP DD-") And Not (element.Type.Contains("-ES")) Then
                element.ArticleNumber = "0930.080"
            Else
                element.ArticleNumber = ""
            End If
            element.Weight = 0R
        End If
    End Sub

    ''' <summary>
    ''' Integer cover is widened to Double, so both overloads share one formula.
    ''' </summary>
    Public Overrides Function GetLk(slabThickness As Integer, cv As Integer) As Double
        Return GetLk1(slabThickness, cv)
    End Function

    Public Overrides Function GetLk1(slabThickness As Integer, cv As Double) As Double
        Dim m_coverThickness = 0.6

        'For NL users
        Dim l = slabThickness - cv - m_coverThickness

        ' l = slabThickness - cv - 0.6, and the result is 35 * 0.4 * l = 14 * l. System.Math.Round rounds
        ' halves to even. Example: 20 and 3 give l 16.4 and 229.6, rounded to 230.
        Return System.Math.Round(35 * l * 0.4, 0)
    End Function

    ''' <summary>
    ''' Maps a resistance to its fallback twin. Nothing stays Nothing, and an unflagged row is
    ''' returned unchanged. A flagged row is matched in the pool on every attribute except the four
    ''' forces. SingleOrDefault gives Nothing when there is no twin and throws when more than one
    ''' matches.
    ''' </summary>
    Protected Function GetFallbackElement(resistance As Hit2Resistance, pool As IEnumerable(Of Hit2Resistance)) As Hit2Resistance
        If Object.ReferenceEquals(resistance, Nothing) Then
            Return Nothing
        End If

        If resistance.Is1_3VRdStatisfied = False Then
            Return resistance
        End If

        Dim builder As PocoPredicateBuilder = resistance.AsPocoPredicateBuilder()
        ' Clearing the forces removes them from the predicate, so only type, geometry and the
        ' other attributes are compared.
        builder.M1 = Nothing
        builder.M2 = Nothing
        builder.V1 = Nothing
        builder.V2 = Nothing

        Return pool.Where(AddressOf builder.Predicate).SingleOrDefault()
    End Function

    ''' <summary>
    ''' Copies the four resistance values into the interface type and labels them with line units:
    ''' kNm/m for the moments and kN/m for the shears.
    ''' </summary>
    Protected Function ConvertToInterface(resistance As Hit2Resistance) As IHitResistance
        If resistance Is Nothing Then
            Return Nothing
        End If

        Return New HitResistance() With {.M1 = resistance.M1, .M2 = resistance.M2, .V1 = resistance.V1, .V2 = resistance.V2, .UnitM = "kNm/m", .UnitV = "kN/m"}
    End Function

    ''' <summary>
    ''' Writes the shear bar diameter with at least two digits. For example 8 becomes "08" and 12
    ''' stays "12".
    ''' </summary>
    Protected Overridable Function ConvertToShearbarDiameterNamePart(shearbarDiameter As Double) As String
        Return String.Format("{0:00}", shearbarDiameter)
    End Function

End Class
