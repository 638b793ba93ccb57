' Turns resistance records into a selectable set of DVL elements and picks the one to use. Both
' Create overloads run the same per-record pipeline: copy allowables and geometry, drop records
' below the minimum shearbar diameter, scale the bar counts for 500 and 250 lengths, clone the
' static forces, build the type code and look up its data, then keep the element only if both
' utilizations stay under the maximum. The two overloads differ only in where they read bar
' counts, diameter, fallback and insulating width. After the loop, SupportCustom runs and then
' SortAndSelect, which takes the first kept element or replaces the set with Nothing.
Imports HIT.Data.Elements.Poco
Imports HIT.Data.Dd

Namespace Dvl
Friend NotInheritable Class Factory
    Inherits AbstractSelectedElementFactory(Of Parameter)
    Public Sub New(hit2ElementFactory As ISimpleFactory(Of IHit2Element), selectableElementFactory As ISimpleFactory(Of Global.HIT.Contract.ISelectableHitElement(Of Global.HIT.Contract.IHit2Element)), concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
        MyBase.New(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory)
    End Sub

    Private resistanceCalculationHeightOffsetOD As New ResistanceCalculationHeightOffsetOD_II

    ''' <summary>
    ''' Reads bar counts, shearbar diameter and insulating width through Resistance.Height.Diameter,
    ''' and gets the fallback from parameter.FallbackProvider.
    ''' </summary>
    Public Overrides Function Create(elements As IEnumerable(Of Hit2Resistance), parameter As Parameter) As Global.HIT.Contract.ISelectableHitElement
        Dim SelElements = m_selectableElementFactory.Create()
        For i = 0 To elements.Count - 1
            Dim Resistance As Hit2Resistance = elements.ElementAt(i)
            Dim HitElement = m_hit2ElementFactory.Create()

            ' Maps the record's M1, M2, V1, V2 onto the element's negative moment, positive
            ' moment, positive shear and negative shear allowables, in that order.
            Dim AllowMMinus As Double = Resistance.M1
            Dim AllowMPlus As Double = Resistance.M2
            Dim AllowVPlus As Double = Resistance.V1
            Dim AllowVMinus As Double = Resistance.V2
            HitElement.allow_Mminus = AllowMMinus
            HitElement.allow_Mplus = AllowMPlus
            HitElement.allow_Vplus = AllowVPlus
            HitElement.allow_Vminus = AllowVMinus

            HitElement.h = parameter.h
            HitElement.Length = parameter.l

            HitElement.MainType = Resistance.Height.Diameter.Properties.MainType
            HitElement.Fallback = parameter.FallbackProvider.Invoke(Resistance)
            HitElement.Is1_3VRdStatisfied = Resistance.Is1_3VRdStatisfied

            Dim tb As Double = Resistance.Height.Diameter.Properties.TB
            Dim sb As Double = Resistance.Height.Diameter.Properties.SB
            Dim shearbarDiameter As Double = Resistance.Height.Diameter.QsD
            ' The 0.001 tolerance keeps a diameter that equals the minimum but differs by floating
            ' rounding, e.g. 11.9995 against a minimum of 12.
            If shearbarDiameter < parameter.MinShearbarDiameter - 0.001 Then
                Continue For
            End If

            ' At length 500 each count is halved. Both rounded counts must be even, and the
            ' diameter must not exclude halves, or the record is skipped: tb 8 and sb 6 become 4
            ' and 3, while tb 7 is dropped.
            If Math.Abs(parameter.l - 500) < 0.001 Then
                If Resistance.Height.Diameter.ExcludedHalve OrElse (SellaVia.Math.MathPlus.Round(Of Integer)(sb, 0) Mod 2 <> 0 Or SellaVia.Math.MathPlus.Round(Of Integer)(tb, 0) Mod 2 <> 0) Then
                    Continue For
                End If
                sb /= 2
                tb /= 2
            End If
            ' At length 250 the counts are quartered under the same rule with divisibility by 4:
            ' tb 8 and sb 4 become 2 and 1. The two length checks cannot both match.
            If Math.Abs(parameter.l - 250) < 0.001 Then
                If Resistance.Height.Diameter.QuartersExcluded OrElse (SellaVia.Math.MathPlus.Round(Of Integer)(sb, 0) Mod 4 <> 0 Or SellaVia.Math.MathPlus.Round(Of Integer)(tb, 0) Mod 4 <> 0) Then
                    Continue For
                End If
                sb /= 4
                tb /= 4
            End If

            If parameter.staticForces IsNot Nothing Then
                ' Each element gets its own clone, so the forces object must implement ICloneable
                ' or the cast fails.
                HitElement.StaticForces = CType(CType(parameter.staticForces, System.ICloneable).Clone(), Global.HIT.Contract.IStaticForces)
            End If
            HitElement.LoadFactor = parameter.loadFactor
            ' Line and point forces reset both ratios to zero; any other forces type leaves the
            ' new element's ratios untouched.
            If TypeOf parameter.staticForces Is Global.HIT.Contract.IHit2StaticForcesLine Then
                HitElement.Ved_Ratio = 0
                HitElement.Med_Ratio = 0
            ElseIf TypeOf parameter.staticForces Is Global.HIT.Contract.IHit2StaticForcesPoint Then
                HitElement.Ved_Ratio = 0
                HitElement.Med_Ratio = 0
            End If


            Dim width As String = Resistance.Height.Diameter.Properties.InsulatingWidth.ToString
            Dim bendingAsSymbol As String = String.Empty
            ' Worked example with tb 4, sb 3, h 200, l 500, nomC 30, cover increment 5 and a
            ' converter returning "X": "HIT-<width> DVL-0403-20-050-35-X". bendingAsSymbol is
            ' always empty here.
            HitElement.Type = $"HIT-{width} DVL-{tb:00}{sb:00}-{HitElement.h / 10:0}-{parameter.l / 10:000}-{parameter.nomC + parameter.incTopCoverConstructive:0}-{parameter.ShearbarDiameterNameConvert.Invoke(shearbarDiameter)}{bendingAsSymbol}"

            ' The data lookup uses the code before any "-SK" suffix is added below.
            If Not Object.ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                HitElement.Data = parameter.DataElementFactory.GetElement(HitElement.Type)
            End If

            ' AndAlso keeps Direction from being read when the element is not a corner.
            If parameter.IsCorner AndAlso parameter.Direction.ToUpper().Equals("X") Then
                HitElement.IsElementOnTheHead = True
            End If

            If parameter.BearingProperties IsNot Nothing AndAlso parameter.BearingProperties.HightOffsetType <> Global.HIT.Contract.HeightOffsetType.None Then
                HitElement.Type += "-SK"
            End If

            If parameter.BearingProperties IsNot Nothing AndAlso parameter.BearingProperties.HightOffsetType <> Global.HIT.Contract.HeightOffsetType.None Then
                HitElement.HeightOffset = parameter.BearingProperties.HightOffsetType
            End If

            ' And evaluates both comparisons. An element whose utilization equals the maximum is
            ' not added, but it is still kept in the loop for the next step.
            If HitElement.utiliz_M < parameter.MaximumUtilization And HitElement.utiliz_V < parameter.MaximumUtilization Then
                SelElements.ElementList.Add(HitElement)
            End If

            ' Runs for every record that passed the diameter and length filters, whether or not it
            ' was added to the list.
            SetArticleNumberWeight(HitElement)
        Next

        ' SupportCustom runs before SortAndSelect, so the selection sees the list as SupportCustom
        ' leaves it.
        SupportCustom(SelElements, parameter)
        SortAndSelect(SelElements, parameter)

        Return SelElements
    End Function

    ''' <summary>
    ''' Takes bar counts, diameter, exclusion flags and fallback directly from each record, and the
    ''' insulating width from the parameter rather than the record. Is1_3VRdStatisfied is True
    ''' exactly when the record is not a fallback resistance.
    ''' </summary>
    Public Overrides Function Create(elements As IEnumerable(Of IHitElementWithResistance), parameter As Parameter) As Global.HIT.Contract.ISelectableHitElement
        Dim SelElements = m_selectableElementFactory.Create()
        For Each resistance As IHitElementWithResistance In elements
            Dim HitElement = m_hit2ElementFactory.Create()

            Dim AllowMMinus As Double = resistance.M1
            Dim AllowMPlus As Double = resistance.M2
            Dim AllowVPlus As Double = resistance.V1
            Dim AllowVMinus As Double = resistance.V2
            HitElement.allow_Mminus = AllowMMinus
            HitElement.allow_Mplus = AllowMPlus
            HitElement.allow_Vplus = AllowVPlus
            HitElement.allow_Vminus = AllowVMinus

            HitElement.h = parameter.h
            HitElement.Length = parameter.l

            HitElement.MainType = resistance.MainType
            HitElement.Fallback = resistance.FallbackResistance
            HitElement.Is1_3VRdStatisfied = Not resistance.IsFallbackResistance

            Dim tb As Double = resistance.Tb
            Dim sb As Double = resistance.Sb
            Dim shearbarDiameter As Double = resistance.ShearbarDiameter
            If shearbarDiameter < parameter.MinShearbarDiameter - 0.001 Then
                Continue For
            End If

            If Math.Abs(parameter.l - 500) < 0.001 Then
                If resistance.Exclude50 OrElse (SellaVia.Math.MathPlus.Round(Of Integer)(sb, 0) Mod 2 <> 0 Or SellaVia.Math.MathPlus.Round(Of Integer)(tb, 0) Mod 2 <> 0) Then
                    Continue For
                End If
                sb /= 2
                tb /= 2
            End If
            If Math.Abs(parameter.l - 250) < 0.001 Then
                If resistance.Exclude25 OrElse (SellaVia.Math.MathPlus.Round(Of Integer)(sb, 0) Mod 4 <> 0 Or SellaVia.Math.MathPlus.Round(Of Integer)(tb, 0) Mod 4 <> 0) Then
                    Continue For
                End If
                sb /= 4
                tb /= 4
            End If

            If parameter.staticForces IsNot Nothing Then
                HitElement.StaticForces = CType(CType(parameter.staticForces, System.ICloneable).Clone(), Global.HIT.Contract.IStaticForces)
            End If
            HitElement.LoadFactor = parameter.loadFactor
            If TypeOf parameter.staticForces Is Global.HIT.Contract.IHit2StaticForcesLine Then
                HitElement.Ved_Ratio = 0
                HitElement.Med_Ratio = 0
            ElseIf TypeOf parameter.staticForces Is Global.HIT.Contract.IHit2StaticForcesPoint Then
                HitElement.Ved_Ratio = 0
                HitElement.Med_Ratio = 0
            End If

            Dim width As String = parameter.insulatingWidth.ToString()
            Dim bendingAsSymbol As String = String.Empty
            HitElement.Type = $"HIT-{width} DVL-{tb:00}{sb:00}-{HitElement.h / 10:0}-{parameter.l / 10:000}-{parameter.nomC + parameter.incTopCoverConstructive:0}-{parameter.ShearbarDiameterNameConvert.Invoke(shearbarDiameter)}{bendingAsSymbol}"

            If Not Object.ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                HitElement.Data = parameter.DataElementFactory.GetElement(HitElement.Type)
            End If

            If parameter.IsCorner AndAlso parameter.Direction.ToUpper().Equals("X") Then
                HitElement.IsElementOnTheHead = True
            End If

            If parameter.BearingProperties IsNot Nothing AndAlso parameter.BearingProperties.HightOffsetType <> Global.HIT.Contract.HeightOffsetType.None Then
                HitElement.Type += "-SK"
            End If

            If parameter.BearingProperties IsNot Nothing AndAlso parameter.BearingProperties.HightOffsetType <> Global.HIT.Contract.HeightOffsetType.None Then
                HitElement.HeightOffset = parameter.BearingProperties.HightOffsetType
            End If

            If HitElement.utiliz_M < parameter.MaximumUtilization And HitElement.utiliz_V < parameter.MaximumUtilization Then
                SelElements.ElementList.Add(HitElement)
            End If

            SetArticleNumberWeight(HitElement)
        Next


        SupportCustom(SelElements, parameter)
        SortAndSelect(SelElements, parameter)

        Return SelElements
    End Function

    ''' <summary>
    ''' Does no sorting: it picks the first element in list order, which is the input order after
    ''' filtering. When the list is empty it sets the by-reference argument to Nothing; both Create
    ''' overloads pass their local, so they then return Nothing, and callers must handle that.
    ''' </summary>
    Protected Overrides Sub SortAndSelect(ByRef SelElement As Global.HIT.Contract.ISelectableHitElement(Of Global.HIT.Contract.IHit2Element), parameter As Parameter)
        If SelElement.ElementList.Count > 0 Then
            SelElement.Element = SelElement.ElementList.Item(0)
        Else
            SelElement = Nothing
        End If
    End Sub
End Class
End Namespace
