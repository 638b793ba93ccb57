Imports HIT.Contract
Imports HIT.Data.Elements.Poco

' HIT.Data.Contracts: the contracts of the element factories (031) and their 025 implementers, written from their callers.
Namespace Contracts

    ''' <summary>Creates a new instance on each call (025 ActivatorFactory).</summary>
    Public Interface ISimpleFactory(Of T)
        Function Create() As T
    End Interface

    ''' <summary>The concrete edge failure for a utilisation beta (025 ConcreteEdgeFailureFactory).</summary>
    Public Interface IConcreteEdgeFailureFactory
        Function Create(beta As Double) As IConcreteEdgeFailure
    End Interface

    ''' <summary>The shear bar angle of an element (025 ShearReinforcementAngleProvider).</summary>
    Public Interface IShearReinforcementAngleProvider
        Function ShearBarAngle(element As IHit2Element, sbDiameter As Double) As Double
    End Interface

    ''' <summary>The OD height-offset resistance calculation (025 ResistanceCalculationHeightOffsetOD).</summary>
    Public Interface IResistanceCalculationHeightOffsetOd
        ReadOnly Property Beta As Double
        ReadOnly Property VRd As Double
        ReadOnly Property VRd_Minus As Double
        ReadOnly Property MRd As Double
        ReadOnly Property MRd_Minus As Double
        ReadOnly Property FcEd As Double
        ReadOnly Property FcEd_Minus As Double
        ReadOnly Property FcRd As Double
        ReadOnly Property FcRd_Minus As Double
        ReadOnly Property Asreq_1M As Double
        ReadOnly Property Asreq_1M_Minus As Double
        ReadOnly Property Asprov_1M As Double
        Sub CalculationZVX(concrete As String, hpsp As EInsulatingWidth, b As Double, h As Double, nSB As Integer, nCSB As Integer, dsSB As Double, alpha_SB As Double, vEd_kN_m As Double)
    End Interface

    Public Enum ECustomElementNameOption
        Original
        GarmelixVertrieb
        NameAsProperty
        OnlyProductName
    End Enum

    ''' <summary>Which of source and adapter a CustomDataElementFactory asks, and in what order.</summary>
    Public Enum ECustomElementNameSearchPattern
        All
        Inclusive
        Exclusive
        Unlimited
    End Enum

    ''' <summary>The user's custom elements as data elements (025 CustomElementAdapter).</summary>
    Public Interface ICustomElementAdapter
        Inherits IHitDataElementFactory
        Property NameOption As ECustomElementNameOption
        Property IsEsType As Boolean
    End Interface

    ''' <summary>A data element factory that merges the catalogue with the custom elements (025 CustomDataElementFactory).</summary>
    Public Interface ICustomDataElementFactory
        Inherits IHitDataElementFactory
        Property SearchPattern As ECustomElementNameSearchPattern
        ReadOnly Property Source As IHitDataElementFactory
        ReadOnly Property Adapter As ICustomElementAdapter
    End Interface

    ''' <summary>A factory of 031 as SelectedElementFactories hands it out: resistance rows in, ranked selectable element out.</summary>
    Public Interface ISelectedElementFactory
        Function Create(elements As IEnumerable(Of Hit2Resistance), parameter As Object) As ISelectableHitElement
        Function Create(elements As IEnumerable(Of IHitElementWithResistance), parameter As Object) As ISelectableHitElement
    End Interface

    ''' <summary>The base of the per-type factories; T is the type's Parameter.</summary>
    Public MustInherit Class AbstractSelectedElementFactory(Of T)
        Implements ISelectedElementFactory

        ' The factories write Data, Fallback, HeightOffset, ... which IHit2Element only reads: they get 025's Hit2Element.
        Protected ReadOnly m_hit2ElementFactory As Hit2ElementSource
        Protected ReadOnly m_selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of IHit2Element))
        Protected ReadOnly m_concreteEdgeFailureFactory As IConcreteEdgeFailureFactory

        Protected Sub New(hit2ElementFactory As ISimpleFactory(Of IHit2Element), selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of IHit2Element)), concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
            m_hit2ElementFactory = New Hit2ElementSource(hit2ElementFactory)
            m_selectableElementFactory = selectableElementFactory
            m_concreteEdgeFailureFactory = concreteEdgeFailureFactory
        End Sub

        Public MustOverride Function Create(elements As IEnumerable(Of Hit2Resistance), parameter As T) As ISelectableHitElement
        Public MustOverride Function Create(elements As IEnumerable(Of IHitElementWithResistance), parameter As T) As ISelectableHitElement
        Protected MustOverride Sub SortAndSelect(ByRef SelElement As ISelectableHitElement(Of IHit2Element), parameter As T)

        Private Function CreateElement(elements As IEnumerable(Of Hit2Resistance), parameter As Object) As ISelectableHitElement Implements ISelectedElementFactory.Create
            Return Create(elements, DirectCast(parameter, T))
        End Function

        Private Function CreateElement(elements As IEnumerable(Of IHitElementWithResistance), parameter As Object) As ISelectableHitElement Implements ISelectedElementFactory.Create
            Return Create(elements, DirectCast(parameter, T))
        End Function

        ''' <summary>
        ''' With a custom data element factory in the parameter, the user's own elements of the type that carry
        ''' the demand join the list (unless only the catalogue is searched), and the listed elements take their data from it.
        ''' </summary>
        Protected Sub SupportCustom(selElement As ISelectableHitElement(Of IHit2Element), parameter As T)
            Dim custom = TryCast(parameter, ICustomDataElementFactoryParameter)?.CustomDataElementFactory
            If custom Is Nothing Then Return
            Dim adapter = TryCast(custom.Adapter, CustomElementAdapter)
            If adapter IsNot Nothing AndAlso custom.SearchPattern <> ECustomElementNameSearchPattern.Exclusive Then
                Dim own As IEnumerable(Of IHit2Element) = Nothing
                Dim p As Object = parameter
                If TypeOf p Is Mvx.Parameter Then
                    With DirectCast(p, Mvx.Parameter)
                        own = adapter.GetMvElements(.l, .h, .insulatingWidth, .m_2, .v_1, .staticForces, .loadFactor, .nomC + .incTopCoverConstructive)
                    End With
                ElseIf TypeOf p Is Zvx.Parameter Then
                    With DirectCast(p, Zvx.Parameter)
                        own = adapter.GetZvElements(.l, .h, .insulatingWidth, .m, .q, .staticForces, .loadFactor, .nomC + .incTopCoverConstructive)
                    End With
                ElseIf TypeOf p Is Dd.Parameter Then
                    With DirectCast(p, Dd.Parameter)
                        own = adapter.GetDdElements(.l, .h, .insulatingWidth, .m_1, .m_2, .v_1, .v_2, .staticForces, .loadFactor, .nomC + .incTopCoverConstructive)
                    End With
                ElseIf TypeOf p Is Zdx.Parameter Then
                    With DirectCast(p, Zdx.Parameter)
                        own = adapter.GetZdElements(.l, .h, .insulatingWidth, 0, 0, .v_max, .v_min, .staticForces, .loadFactor, .nomC + .incTopCoverConstructive)
                    End With
                End If
                If own IsNot Nothing Then selElement.ElementList.AddRange(own)
            End If
            For Each element In selElement.ElementList.OfType(Of Hit2Element)()
                element.Data = TryCast(custom.GetElement(element.Type), IHit2DataElement)
            Next
        End Sub

        ''' <summary>The element carries a copy of the forces and the load factor; the ratios come from the maximum shear and moment (line: per metre, point: absolute).</summary>
        Protected Sub SetStaticForces(element As Hit2Element, staticForces As IStaticForces, loadFactor As Double)
            ' The forces first: the load factor's setter computes the utilisation from them.
            If staticForces IsNot Nothing Then element.StaticForces = DirectCast(staticForces.Clone(), IStaticForces)
            element.LoadFactor = loadFactor
            If staticForces Is Nothing Then Return
            If TypeOf staticForces Is IHit2StaticForcesLine Then
                Dim sf = DirectCast(staticForces, IHit2StaticForcesLine)
                element.Ved_Ratio = sf.maxV.Value(SellaVia.Measurement.Lineload.kN_m)
                element.Med_Ratio = sf.maxM.Value(SellaVia.Measurement.LineMoment.kNm_m)
            ElseIf TypeOf staticForces Is IHit2StaticForcesPoint Then
                Dim sf = DirectCast(staticForces, IHit2StaticForcesPoint)
                element.Ved_Ratio = sf.maxV.Value(SellaVia.Measurement.Pointload.kN)
                element.Med_Ratio = sf.maxM.Value(SellaVia.Measurement.PointMoment.kNm)
            End If
        End Sub

        Protected Shared Function ElementHeightOffsetType(hot As HeightOffsetType) As HeightOffsetType
            Return DBDesignCodeFundation.ElementHeightOffsetType(hot)
        End Function

        Protected Sub SetArticleNumberWeight(element As IHitElement)
            DBDesignCode_HIT2X_DIN1045_1.SetArticleNumberWeight(element)
        End Sub

        Protected NotInheritable Class Hit2ElementSource
            Private ReadOnly m_factory As ISimpleFactory(Of IHit2Element)

            Public Sub New(factory As ISimpleFactory(Of IHit2Element))
                m_factory = factory
            End Sub

            Public Function Create() As Hit2Element
                Return DirectCast(m_factory.Create(), Hit2Element)
            End Function
        End Class

    End Class

End Namespace
