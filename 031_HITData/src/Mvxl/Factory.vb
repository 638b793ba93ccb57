' Turns resistance records into selectable MVXL elements and picks one of them. Each of the two
' Create overloads runs the same steps on every record. It filters records by shear bar diameter,
' cover and length, and halves the bar counts at length 500. It then builds a type code, runs a
' concrete edge check for d_typ offsets and adds the element when it stays below the maximum
' utilization. After the loop, each overload calls SupportCustom and then SortAndSelect on the
' shared list. SortAndSelect chooses the element to use, preferring one without the "-SK" suffix.
' The overloads differ only in where the bar counts, diameter and exclusion flag come from.
Imports HIT.Contract
Imports HIT.Data.Elements.Poco
Imports HIT.Data.Mvxl
Imports HIT.Project


Namespace Mvxl

    Friend NotInheritable Class Factory
        Inherits AbstractSelectedElementFactory(Of Parameter)

        Sub New(ByVal hit2ElementFactory As ISimpleFactory(Of IHit2Element), ByVal selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of HIT.Contract.IHit2Element)), ByVal concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
            MyBase.New(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory)
        End Sub

        ''' <summary>
        ''' Shared by every Create call; its BetaMVXL gives the utilization that is checked only for
        ''' d_typ height offsets.
        ''' </summary>
        Private resistanceCalculationHeightOffsetOD As New ResistanceCalculationHeightOffsetOD_II

        ''' <summary>
        ''' Reads the bar counts, the shear bar diameter (QsD) and the exclusion flag through
        ''' element.Height.Diameter. Nothing is stored back on the input records.
        ''' </summary>
        Public Overrides Function Create(elements As IEnumerable(Of Hit2Resistance), parameter As Parameter) As ISelectableHitElement
            Dim selectedElementList = m_selectableElementFactory.Create

            ' Walks the records by index with ElementAt. A Continue For drops the current record
            ' without adding any element for it.
            For i As Integer = 0 To elements.Count - 1
                Dim element = elements.ElementAt(i)
                Dim hit2Element = m_hit2ElementFactory.Create
                Dim m_1 = element.M1
                Dim m_2 = element.M2
                Dim v_1 = element.V1
                Dim v_2 = element.V2
                ' The positive moment limit is always 0. The negative moment limit comes from M1,
                ' and V1 and V2 become the positive and negative shear limits.
                hit2Element.allow_Mplus = 0.0
                hit2Element.allow_Mminus = m_1
                hit2Element.allow_Vplus = v_1
                hit2Element.allow_Vminus = v_2
                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = element.Height.Diameter.Properties.MainType
                Dim CSB = element.Height.Diameter.Properties.CSB
                Dim TB = element.Height.Diameter.Properties.TB
                Dim SB = element.Height.Diameter.Properties.SB

                ' A record is processed only when at least one of the three conditions fails. For
                ' QsD 10, h 200 and nomC 30, h − nomC is 170, so it is processed. With h 160, h −
                ' nomC is 130, within 130.001, and nomC is under 50, so the record yields nothing.
                If Not (element.Height.Diameter.QsD >= 10 _
                            And Math.Abs(parameter.h - parameter.nomC) <= 130.001 _
                            And parameter.nomC < 50) Then
                    'set static forces  !!before Sort_And_Select

                    If Math.Abs(parameter.l - 500.0) < 0.001 Then
                        'Exclude50 of 10mm bars
                        If element.Height.Diameter.ExcludedHalve Then Continue For
                        'this mean 50(or 2x50) bars (one 10mm bar = 10 shearbars) are excluded
                        'so the number of D10 bars are always even and also the number of shearbars are even
                        'if therefor a number is odd it is an indicator that also odd shearbars was calculated if excludedhalve is disabled

                        'Here we are creating 2 x 5mm bars out of 1 10 bar (but leaving the diameter of shearbar as in the database)
                        If (CSB Mod 2 <> 0 OrElse TB Mod 2 <> 0 OrElse SB Mod 2 <> 0) Then Continue For

                        ' Each 10 mm bar counts as two 5 mm bars. For example, CSB 8, TB 12 and SB
                        ' 6 become 4, 6 and 3. These halved values feed both the type code and
                        ' BetaMVXL.
                        CSB = CSB \ 2
                        TB = TB \ 2
                        SB = SB \ 2
                    End If

                    ' Length 250 is always skipped, so no element of that length is ever produced.
                    If Math.Abs(parameter.l - 250.0) < 0.001 Then Continue For

                    ' Must run before the utiliz_M/utiliz_V comparison further down, which decides
                    ' whether the element is kept.
                    SetStaticForces(hit2Element, parameter.staticForces, parameter.loadFactor)
                    ' GeometryCase must not be Nothing here, or Contains fails.
                    hit2Element.IsCheck_Med_RatioWithNull = parameter.GeometryCase.Contains("Case1_")
                    Dim strInsWidth = parameter.insulatingWidth.ToString
                    Dim strdiameterS As String = String.Empty

                    ' With width 80, TB 6, CSB 4, h 200, Length 500, cover 30+0, SB 3 and QsD 10,
                    ' this gives "HIT-80 MVXL-0604-20-050-30-0310". strdiameterS is empty, so it
                    ' adds nothing. The code is later the lookup key for Data and the marker
                    ' tested by SortAndSelect.
                    hit2Element.Type = String.Format(
                            "HIT-{0} MVXL-{1:00}{2:00}-{3:0}-{4:000}-{5:0}-{6:00}{7:00}{8}", strInsWidth,
                            TB, CSB, hit2Element.h / 10, hit2Element.Length / 10,
                            parameter.nomC + parameter.incTopCoverConstructive, SB, element.Height.Diameter.QsD, strdiameterS)
                    ' Any non-standard offset marks the type with "-SK" and stores the offset type
                    ' on the element.
                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.Standard Then hit2Element.Type += "-SK"
                    End If
                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.Standard Then hit2Element.HeightOffset = parameter.BearingProperties.HightOffsetType
                    End If

                    If parameter.BearingProperties IsNot Nothing Then
                        ' The check uses the halved TB and CSB and a fixed 12.0. It also takes the
                        ' bar angle, |m_2| and the larger of v_1 and |v_2| from the parameter.
                        ' ConcreteEdgeFailure is set before the threshold test, but an element
                        ' over the limit is dropped and never reaches SetArticleNumberWeight.
                        If parameter.BearingProperties.HightOffsetType = HeightOffsetType.d_typ Then
                            Dim alpha = parameter.AngleProvider.ShearBarAngle(hit2Element, element.Height.Diameter.QsD)
                            Dim maxUtilization = resistanceCalculationHeightOffsetOD.BetaMVXL(parameter.ConcreteMin, parameter.ConcreteSlab, parameter.insulatingWidth, parameter.l, parameter.h - parameter.nomC, TB, CSB, 12.0, alpha, Math.Abs(parameter.m_2), Math.Max(parameter.v_1, Math.Abs(parameter.v_2)))
                            hit2Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(maxUtilization)
                            If maxUtilization > parameter.MaximumUtilization Then Continue For
                        End If
                    End If
                    ' The data element is looked up by the type code built above, including any
                    ' "-SK" suffix.
                    If Not ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                        hit2Element.Data = parameter.DataElementFactory.GetElement(hit2Element.Type)
                    End If
                    ' The comparison is strict, so an element at exactly MaximumUtilization is not
                    ' added. SetArticleNumberWeight still runs on it either way.
                    If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then selectedElementList.ElementList.Add(hit2Element)
                    SetArticleNumberWeight(hit2Element)
                End If

            Next
            ' Runs once after the loop: SupportCustom first, then SortAndSelect, which can replace
            ' the list variable with Nothing.
            SupportCustom(selectedElementList, parameter)
            SortAndSelect(selectedElementList, parameter)
            Return selectedElementList
        End Function

        ''' <summary>
        ''' Same steps as the other overload. Here the bar counts, MainType, ShearbarDiameter and
        ''' Exclude50 come straight from the record.
        ''' </summary>
        Public Overrides Function Create(elements As IEnumerable(Of IHitElementWithResistance), parameter As Parameter) As ISelectableHitElement
            Dim selectedElementList = m_selectableElementFactory.Create
            For Each element In elements
                Dim hit2Element = m_hit2ElementFactory.Create
                Dim m_1 = element.M1
                Dim m_2 = element.M2
                Dim v_1 = element.V1
                Dim v_2 = element.V2
                hit2Element.allow_Mplus = 0.0
                hit2Element.allow_Mminus = m_1
                hit2Element.allow_Vplus = v_1
                hit2Element.allow_Vminus = v_2
                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = element.MainType
                Dim CSB = element.Csb
                Dim TB = element.Tb
                Dim SB = element.Sb
                If Not (element.ShearbarDiameter >= 10 _
                        And Math.Abs(parameter.h - parameter.nomC) <= 130.001 _
                        And parameter.nomC < 50) Then
                    'set static forces  !!before Sort_And_Select

                    If Math.Abs(parameter.l - 500.0) < 0.001 Then
                        'Exclude50 of 10mm bars
                        If element.Exclude50 Then Continue For

                        ' An odd count cannot be split into 5 mm pairs, so the record is skipped.
                        If (CSB Mod 2 <> 0 OrElse TB Mod 2 <> 0 OrElse SB Mod 2 <> 0) Then Continue For

                        CSB = CSB \ 2
                        TB = TB \ 2
                        SB = SB \ 2
                    End If

                    If Math.Abs(parameter.l - 250.0) < 0.001 Then Continue For

                    SetStaticForces(hit2Element, parameter.staticForces, parameter.loadFactor)
                    hit2Element.IsCheck_Med_RatioWithNull = parameter.GeometryCase.Contains("Case1_")
                    Dim strInsWidth = parameter.insulatingWidth.ToString
                    Dim strdiameterS As String = String.Empty

                    hit2Element.Type = String.Format(
                            "HIT-{0} MVXL-{1:00}{2:00}-{3:0}-{4:000}-{5:0}-{6:00}{7:00}{8}", strInsWidth,
                            TB, CSB, hit2Element.h / 10, hit2Element.Length / 10,
                            parameter.nomC + parameter.incTopCoverConstructive, SB, element.ShearbarDiameter, strdiameterS)

                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.Standard Then hit2Element.Type += "-SK"
                    End If
                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.Standard Then hit2Element.HeightOffset = parameter.BearingProperties.HightOffsetType
                    End If

                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType = HeightOffsetType.d_typ Then
                            Dim alpha = parameter.AngleProvider.ShearBarAngle(hit2Element, element.ShearbarDiameter)
                            ' The arguments match the other overload; only the diameter source
                            ' differs.
                            Dim maxUtilization = resistanceCalculationHeightOffsetOD.BetaMVXL(parameter.ConcreteMin, parameter.ConcreteSlab, parameter.insulatingWidth, parameter.l, parameter.h - parameter.nomC, TB, CSB, 12.0, alpha, Math.Abs(parameter.m_2), Math.Max(parameter.v_1, Math.Abs(parameter.v_2)))
                            hit2Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(maxUtilization)
                            If maxUtilization > parameter.MaximumUtilization Then Continue For
                        End If
                    End If
                    If Not ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                        hit2Element.Data = parameter.DataElementFactory.GetElement(hit2Element.Type)
                    End If
                    If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then selectedElementList.ElementList.Add(hit2Element)
                    SetArticleNumberWeight(hit2Element)
                End If
            Next
            SupportCustom(selectedElementList, parameter)
            SortAndSelect(selectedElementList, parameter)
            Return selectedElementList
        End Function

        ''' <summary>
        ''' Sets Element on the list, or sets the ByRef argument to Nothing when the list is empty,
        ''' in which case Create returns Nothing.
        ''' </summary>
        Protected Overrides Sub SortAndSelect(ByRef SelElement As ISelectableHitElement(Of HIT.Contract.IHit2Element), parameter As Parameter)
            If SelElement.ElementList.Count > 0 Then
                ' Defaults to the first element in list order, which stays the result when no rule
                ' below replaces it.
                SelElement.Element = SelElement.ElementList.Item(0)
                If SelElement.Element.Type.Contains("-SK") Then

                    ' A "-SK" first choice is swapped for the first element without "-SK", if one
                    ' exists.
                    Dim elementWithoutSk = SelElement.ElementList.Where(Function(n) Not n.Type.Contains("-SK")).FirstOrDefault()
                    If elementWithoutSk IsNot Nothing Then
                        SelElement.Element = elementWithoutSk
                        Return
                    End If

                    ' When every element is "-SK", a reorder happens only for a non-standard
                    ' offset with a data factory and more than 12 tension bars on the first
                    ' element.
                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.Standard AndAlso parameter.DataElementFactory IsNot Nothing Then
                            Dim dataElement As IHit2DataElement = parameter.DataElementFactory.GetElement(SelElement.Element.Type)

                            If dataElement IsNot Nothing AndAlso dataElement.Tensionbars > 12 Then
                                ' Sorts by tension bars and then by compound shear brackets.
                                ' Elements with no data get 99999, so they sort last. For example,
                                ' A (14, 4), B (14, 2) and C (no data) order as B, A, C.
                                ' dataElement is reassigned inside the lambdas, but its value has
                                ' already been tested above.
                                Dim orderedList As IEnumerable(Of HIT.Contract.IHit2Element) = SelElement.ElementList.OrderBy(Function(n) As Integer
                                                                                                                                   dataElement = parameter.DataElementFactory.GetElement(n.Type)
                                                                                                                                   If dataElement IsNot Nothing Then
                                                                                                                                       Return dataElement.Tensionbars
                                                                                                                                   Else
                                                                                                                                       Return 99999
                                                                                                                                   End If
                                                                                                                               End Function).ThenBy(Function(n) As Integer
                                                                                                                                                        dataElement = parameter.DataElementFactory.GetElement(n.Type)
                                                                                                                                                        If dataElement IsNot Nothing Then
                                                                                                                                                            Return dataElement.CompoundShearBrackets
                                                                                                                                                        Else
                                                                                                                                                            Return 99999
                                                                                                                                                        End If
                                                                                                                                                    End Function)

                                ' The list is known to be non-empty here, so the first element of
                                ' the ordering is taken.
                                If orderedList.Count > 0 Then
                                    SelElement.Element = orderedList.First
                                    Return
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' An empty list yields no selection at all.
                SelElement = Nothing
            End If
        End Sub
    End Class
End Namespace
