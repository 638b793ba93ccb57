' Builds a selectable set of DD elements from candidate resistance records, with one overload per
' input shape. Each candidate gets a fresh element from the injected factory and is filled with
' allowed moments and shears, geometry and load data. The shear-bar and length filters may then
' drop it; otherwise a type code is formatted and used to look up catalogue data. Candidates whose
' moment and shear utilisations both stay under the limit are listed. After the base SupportCustom
' runs, SortAndSelect picks the chosen element or empties the result.
Imports SellaVia.Math
Imports HIT.Contract
Imports HIT.Data.Elements.Poco

Namespace Dd
    ''' <summary>
    ''' Factory for creating <see cref="ISelectableHitElement"/>.
    ''' </summary>
    Friend NotInheritable Class Factory
        Inherits AbstractSelectedElementFactory(Of Parameter)

        ''' <summary>
        ''' The m_hit2ElementFactory and m_selectableElementFactory fields used by both Create
        ''' overloads are not declared here; they come from the base class this constructor feeds.
        ''' </summary>
        Public Sub New(hit2ElementFactory As ISimpleFactory(Of IHit2Element),
                       selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of HIT.Contract.IHit2Element)),
                       concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
            MyBase.New(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory)
        End Sub

        ''' <summary>
        ''' In this overload main type, insulating width, tb/sb counts and diameter come from
        ''' element.Height.Diameter, the fallback comes from parameter.FallbackProvider, and
        ''' Is1_3VRdStatisfied is copied, unlike the other overload.
        ''' </summary>
        Public Overrides Function Create(elements As IEnumerable(Of Hit2Resistance), parameter As Parameter) As ISelectableHitElement
            Dim selElement = m_selectableElementFactory.Create
            For i As Integer = 0 To elements.Count - 1
                Dim element = elements.ElementAt(i)
                Dim hit2Element = m_hit2ElementFactory.Create
                Dim M_1 = element.M1
                Dim M_2 = element.M2
                Dim V_1 = element.V1
                Dim V_2 = element.V2
                ' M1 and V2 are stored as magnitudes and negated here, so the allowed negative moment and the allowed
                ' negative shear carry a minus sign.
                hit2Element.allow_Mminus = -M_1
                hit2Element.allow_Mplus = M_2
                hit2Element.allow_Vplus = V_1
                hit2Element.allow_Vminus = -V_2
                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = element.Height.Diameter.Properties.MainType
                ' The provider is invoked before any filter, so it runs even for records skipped
                ' below, and it must not be Nothing.
                hit2Element.Fallback = parameter.FallbackProvider.Invoke(element)

                hit2Element.Is1_3VRdStatisfied = element.Is1_3VRdStatisfied
                Dim tb = element.Height.Diameter.Properties.TB
                Dim sb = element.Height.Diameter.Properties.SB
                Dim qsD = element.Height.Diameter.QsD
                ' The 0.001 tolerance lets a diameter equal to the minimum within floating-point
                ' noise pass; clearly smaller ones are skipped.
                If qsD < parameter.MinShearbarDiameter - 0.001 Then Continue For
                ' Both counts must round to even numbers and are then halved, e.g. tb=12, sb=6
                ' become 6 and 3, while sb=5 is skipped; the type code below shows the halved
                ' counts.
                If Math.Abs(parameter.l - 500) < 0.001 Then 'Bei Ll=500 das halve Hit rausfiltdern
                    If element.Height.Diameter.ExcludedHalve Then Continue For
                    If (MathPlus.Round(Of Integer)(sb, 0) Mod 2 <> 0) Or (MathPlus.Round(Of Integer)(tb, 0) Mod 2 <> 0) Then Continue For
                    sb /= 2
                    tb /= 2
                End If
                ' Counts must be multiples of 4 and are quartered, e.g. tb=12, sb=8 become 3 and
                ' 2, while sb=6 is skipped; l cannot be near both 500 and 250, so at most one
                ' block applies.
                If Math.Abs(parameter.l - 250) < 0.001 Then 'Bei Ll=250 die Viertels rausfiltern
                    If element.Height.Diameter.QuartersExcluded Then Continue For
                    If (MathPlus.Round(Of Integer)(sb, 0) Mod 4 <> 0) Or (MathPlus.Round(Of Integer)(tb, 0) Mod 4 <> 0) Then Continue For
                    sb /= 4
                    tb /= 4
                End If

                ' The element receives the result of Clone, not the shared parameter.staticForces
                ' instance.
                If Not parameter.staticForces Is Nothing Then hit2Element.StaticForces = CType(parameter.staticForces.Clone, IStaticForces)
                hit2Element.LoadFactor = parameter.loadFactor

                If TypeOf parameter.staticForces Is IHit2StaticForcesLine Then
                    Dim staticForcesLine = CType(parameter.staticForces, IHit2StaticForcesLine)
                    hit2Element.Ved_Ratio = 0
                    hit2Element.Med_Ratio = 0
                ElseIf TypeOf parameter.staticForces Is IHit2StaticForcesPoint Then
                    Dim staticForcesPoint = CType(parameter.staticForces, IHit2StaticForcesPoint)
                    hit2Element.Ved_Ratio = 0
                    hit2Element.Med_Ratio = 0
                End If

                Dim InsulatingWidth = element.Height.Diameter.Properties.InsulatingWidth.ToString
                Dim TypeAddition = String.Empty
                ' For example tb=6, sb=3, h=200, l=500, nomC=30 and incTopCoverConstructive=0 give
                ' the middle part DD-0603-20-050-30; :00 pads counts to two digits, :000 pads l/10
                ' to three, and the empty TypeAddition adds nothing.
                hit2Element.Type = $"HIT-{InsulatingWidth} DD-{tb:00}{sb:00}-{hit2Element.h / 10:0}-{parameter.l / 10:000}-{parameter.nomC + parameter.incTopCoverConstructive:0}-{parameter.ShearbarDiameterNameConvert.Invoke(qsD)}{TypeAddition}"

                ' The lookup uses the type code before the -SK suffix is appended below, so offset
                ' variants are looked up under their base type.
                If Not Object.ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                    hit2Element.Data = CType(parameter.DataElementFactory.GetElement(hit2Element.Type), IHit2DataElement)
                End If

                ' Direction must not be Nothing when IsCorner is true, since ToUpper is called on
                ' it; the comparison ignores case.
                If (parameter.IsCorner) AndAlso (parameter.Direction.ToUpper().Equals("X")) Then
                    hit2Element.IsElementOnTheHead = True
                End If


                If Not parameter.BearingProperties Is Nothing AndAlso parameter.BearingProperties.HightOffsetType <> 0 Then hit2Element.Type = $"{hit2Element.Type}-SK"
                If Not parameter.BearingProperties Is Nothing AndAlso parameter.BearingProperties.HightOffsetType <> 0 Then hit2Element.HeightOffset = parameter.BearingProperties.HightOffsetType

                ' Strict less-than keeps out an element exactly at MaximumUtilization.
                ' SetArticleNumberWeight runs on every element reaching here, listed or not.
                If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then selElement.ElementList.Add(hit2Element)
                SetArticleNumberWeight(hit2Element)
            Next
            SupportCustom(selElement, parameter)
            SortAndSelect(selElement, parameter)
            Return selElement
        End Function

        ''' <summary>
        ''' Here main type, fallback, counts and diameter are read directly from the element, the
        ''' length filters use Exclude50 and Exclude25, the type code takes its width from
        ''' parameter.insulatingWidth, and Is1_3VRdStatisfied is not set.
        ''' </summary>
        Public Overrides Function Create(elements As IEnumerable(Of IHitElementWithResistance), parameter As Parameter) As ISelectableHitElement
            Dim selElement = m_selectableElementFactory.Create
            For Each element As IHitElementWithResistance In elements
                Dim hit2Element = m_hit2ElementFactory.Create
                Dim M_1 = element.M1
                Dim M_2 = element.M2
                Dim V_1 = element.V1
                Dim V_2 = element.V2
                hit2Element.allow_Mminus = -M_1
                hit2Element.allow_Mplus = M_2
                hit2Element.allow_Vplus = V_1
                hit2Element.allow_Vminus = -V_2
                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = element.MainType
                hit2Element.Fallback = element.FallbackResistance
                Dim tb = element.Tb
                Dim sb = element.Sb
                Dim qsD = element.ShearbarDiameter

                If qsD < parameter.MinShearbarDiameter - 0.001 Then Continue For
                If Math.Abs(parameter.l - 500) < 0.001 Then 'Bei Ll=500 das halve Hit rausfiltdern
                    If element.Exclude50 Then Continue For
                    If (MathPlus.Round(Of Integer)(sb, 0) Mod 2 <> 0) Or (MathPlus.Round(Of Integer)(tb, 0) Mod 2 <> 0) Then Continue For
                    sb /= 2
                    tb /= 2
                End If

                If Math.Abs(parameter.l - 250) < 0.001 Then 'Bei Ll=250 die Viertels rausfiltern
                    If element.Exclude25 Then Continue For
                    If (MathPlus.Round(Of Integer)(sb, 0) Mod 4 <> 0) Or (MathPlus.Round(Of Integer)(tb, 0) Mod 4 <> 0) Then Continue For
                    sb /= 4
                    tb /= 4
                End If

                If Not parameter.staticForces Is Nothing Then hit2Element.StaticForces = CType(parameter.staticForces.Clone, IStaticForces)
                hit2Element.LoadFactor = parameter.loadFactor

                If TypeOf parameter.staticForces Is IHit2StaticForcesLine Then
                    Dim staticForcesLine = CType(parameter.staticForces, IHit2StaticForcesLine)
                    hit2Element.Ved_Ratio = 0
                    hit2Element.Med_Ratio = 0
                ElseIf TypeOf parameter.staticForces Is IHit2StaticForcesPoint Then
                    Dim staticForcesPoint = CType(parameter.staticForces, IHit2StaticForcesPoint)
                    hit2Element.Ved_Ratio = 0
                    hit2Element.Med_Ratio = 0
                End If


                Dim InsulatingWidth = parameter.insulatingWidth.ToString
                Dim TypeAddition = String.Empty
                hit2Element.Type = $"HIT-{InsulatingWidth} DD-{tb:00}{sb:00}-{hit2Element.h / 10:0}-{parameter.l / 10:000}-{parameter.nomC + parameter.incTopCoverConstructive:0}-{parameter.ShearbarDiameterNameConvert.Invoke(qsD)}{TypeAddition}"

                If Not Object.ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                    hit2Element.Data = CType(parameter.DataElementFactory.GetElement(hit2Element.Type), IHit2DataElement)
                End If

                If (parameter.IsCorner) AndAlso (parameter.Direction.ToUpper().Equals("X")) Then
                    hit2Element.IsElementOnTheHead = True
                End If

                If Not parameter.BearingProperties Is Nothing AndAlso parameter.BearingProperties.HightOffsetType <> 0 Then hit2Element.Type = $"{hit2Element.Type}-SK"
                If Not parameter.BearingProperties Is Nothing AndAlso parameter.BearingProperties.HightOffsetType <> 0 Then hit2Element.HeightOffset = parameter.BearingProperties.HightOffsetType


                If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then selElement.ElementList.Add(hit2Element)
                SetArticleNumberWeight(hit2Element)
            Next
            SupportCustom(selElement, parameter)
            SortAndSelect(selElement, parameter)
            Return selElement
        End Function

        ''' <summary>
        ''' No sorting happens: the first candidate that passed every check becomes Element. An
        ''' empty list sets the ByRef argument to Nothing, so both Create overloads then return
        ''' Nothing.
        ''' </summary>
        Protected Overrides Sub SortAndSelect(ByRef SelElement As ISelectableHitElement(Of HIT.Contract.IHit2Element), parameter As Parameter)
            If SelElement.ElementList.Count > 0 Then
                SelElement.Element = SelElement.ElementList(0)
            Else
                SelElement = Nothing
            End If
        End Sub
    End Class

End Namespace
