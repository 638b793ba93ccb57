' Turns catalogue records from the provider's current repository into Hit2Element candidates for
' one product family at a time, and keeps those whose capacities cover the requested loads. Each
' Get…Elements method first filters the raw Hit2DataElement records by main type, geometry,
' insulating width, concrete cover and load columns. It then converts them: Convert copies the
' geometry, maps M1/M2/V1/V2 to signed allowed loads per family and builds the type name from
' NameOption and IsEsType. Each converted element then gets the static forces and the load factor,
' and MV elements also get interpolated limits, before a final utilisation filter. GetElement goes
' the other way and finds a raw record by its generated name.
Imports HIT.Contract.Sc
Imports HIT.Data.Custom.Elements
Imports FentaVan.Extensions

Public NotInheritable Class CustomElementAdapter
    Implements Contract.IHitDataElementFactory, ICustomElementAdapter

#Region " Member "
    ''' <summary>
    ''' Read on every Repository access, so each query sees whatever the provider currently holds.
    ''' </summary>
    Private ReadOnly m_provider As Contract.ICustomHit2ElementProviderService

    ''' <summary>
    ''' Selects the naming scheme used by setName. GetElement matches against generated names, so
    ''' changing this changes which names resolve.
    ''' </summary>
    Public Property NameOption As ECustomElementNameOption Implements ICustomElementAdapter.NameOption
    ''' <summary>
    ''' When True, getName appends "-ES" to the generated code. It has no effect under
    ''' OnlyProductName, which skips getName.
    ''' </summary>
    Public Property IsEsType As Boolean Implements ICustomElementAdapter.IsEsType

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Friend, so only code in this assembly creates adapters. A missing provider fails here rather
    ''' than on the first query.
    ''' </summary>
    Friend Sub New(provider As Contract.ICustomHit2ElementProviderService)
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
        m_provider = provider
    End Sub

#End Region

    ''' <summary>
    ''' OfType drops any repository entry that is not a Hit2DataElement. The sequence is re-read
    ''' from the provider each time it is enumerated.
    ''' </summary>
    Private ReadOnly Property Repository As IEnumerable(Of Hit2DataElement)
        Get
            Return m_provider.CurrentRepository.OfType(Of Hit2DataElement)()
        End Get
    End Property

    ''' <summary>
    ''' Every record is converted only to obtain its generated Type, which is compared ignoring
    ''' case, and the raw record is returned rather than the converted element. SingleOrDefault
    ''' yields Nothing when no name matches and throws when two records produce the same name. A
    ''' record with an unknown MainType makes Convert throw unless NameOption is OnlyProductName.
    ''' </summary>
    Public Function GetElement(name As String) As Contract.IHitDataElement Implements Contract.IHitDataElementFactory.GetElement
        Dim q = (From data In Repository
                 Select data, element = Convert(data)
                 Where String.Equals(element.Type, name, StringComparison.InvariantCultureIgnoreCase)
                 Select data
                ).SingleOrDefault()

        Return q

    End Function

    ''' <summary>
    ''' Length, height and cover must equal the stored Doubles exactly, because they are compared
    ''' with =. A record passes the load filter when either moment column reaches m and either shear
    ''' column reaches q.
    ''' </summary>
    Public Function GetMvElements(l As Double, h As Double, insulatingWidth As Contract.EInsulatingWidth, m As Double, q As Double, staticForces As Contract.IStaticForces, loadFactor As Double, concreteCover As Double) As IEnumerable(Of IHit2Element)
        Dim list As List(Of Hit2Element) = (From data In Repository
                                            Where String.Equals(data.MainType, "MV", StringComparison.InvariantCultureIgnoreCase)
                                            Where data.InsulatingWidth = insulatingWidth
                                            Where data.Length = l
                                            Where data.Height = h
                                            Where data.M1 >= m OrElse data.M2 >= m
                                            Where data.V1 >= q OrElse data.V2 >= q
                                            Where data.ConcreteCover = concreteCover
                                            Select Convert(data)
                                            ).ToList()

        ' The ToList above matters here. These elements are mutated, and a deferred query would
        ' convert fresh, unmodified elements on every enumeration. interpolateMv overwrites the
        ' allowed loads that Convert set, so it must run after conversion.
        list.ForEach(Sub(e)
                         Me.setStaticForces(e, staticForces)
                         Me.interpolateMv(e, m, q)
                         e.LoadFactor = loadFactor
                     End Sub)


        ' Runs lazily over the already adjusted list. Only elements whose moment and shear
        ' utilisation both stay below 1.01 are returned.
        Return list.Where(Function(e) e.utiliz_M < 1.01 AndAlso e.utiliz_V < 1.01)
    End Function

    ''' <summary>
    ''' Same selection as GetMvElements but for ZV records and without interpolation, so the allowed
    ''' loads stay as setAllowedLoads mapped them.
    ''' </summary>
    Public Function GetZvElements(l As Double, h As Double, insulatingWidth As Contract.EInsulatingWidth, m As Double, q As Double, staticForces As Contract.IStaticForces, loadFactor As Double, concreteCover As Double) As IEnumerable(Of IHit2Element)

        Dim list As List(Of Hit2Element) = (From data In Repository
                                            Where String.Equals(data.MainType, "ZV", StringComparison.InvariantCultureIgnoreCase)
                                            Where data.InsulatingWidth = insulatingWidth
                                            Where data.Length = l
                                            Where data.Height = h
                                            Where data.M1 >= m OrElse data.M2 >= m
                                            Where data.V1 >= q OrElse data.V2 >= q
                                            Where data.ConcreteCover = concreteCover
                                            Select Convert(data)
                                            ).ToList()

        list.ForEach(Sub(e)
                         Me.setStaticForces(e, staticForces)
                         e.LoadFactor = loadFactor
                     End Sub)

        Return list.Where(Function(e) e.utiliz_M < 1.01 AndAlso e.utiliz_V < 1.01)
    End Function

    ''' <summary>
    ''' Moments are checked per column, M1 against m1 and M2 against m2, and the record passes when
    ''' either column suffices. Shears are checked the same way, V1 against v1 and V2 against v2.
    ''' </summary>
    Public Function GetDdElements(l As Double, h As Double, insulatingWidth As Contract.EInsulatingWidth, m1 As Double, m2 As Double, v1 As Double, v2 As Double, staticForces As Contract.IStaticForces, loadFactor As Double, concreteCover As Double) As IEnumerable(Of IHit2Element)
        Dim list As List(Of Hit2Element) = (From data In Repository
                                            Where String.Equals(data.MainType, "DD", StringComparison.InvariantCultureIgnoreCase)
                                            Where data.InsulatingWidth = insulatingWidth
                                            Where data.Length = l
                                            Where data.Height = h
                                            Where data.M1 >= m1 OrElse data.M2 >= m2
                                            Where data.V1 >= v1 OrElse data.V2 >= v2
                                            Where data.ConcreteCover = concreteCover
                                            Select Convert(data)
                                            ).ToList()

        list.ForEach(Sub(e)
                         Me.setStaticForces(e, staticForces)
                         e.LoadFactor = loadFactor
                     End Sub)

        Return list.Where(Function(e) e.utiliz_M < 1.01 AndAlso e.utiliz_V < 1.01)
    End Function

    ''' <summary>
    ''' Uses the same per-column checks as GetDdElements. setAllowedLoads gives ZD elements zero
    ''' moment limits whatever M1 and M2 hold.
    ''' </summary>
    Public Function GetZdElements(l As Double, h As Double, insulatingWidth As Contract.EInsulatingWidth, m1 As Double, m2 As Double, v1 As Double, v2 As Double, staticForces As Contract.IStaticForces, loadFactor As Double, concreteCover As Double) As IEnumerable(Of IHit2Element)
        Dim list As List(Of Hit2Element) = (From data In Repository
                                            Where String.Equals(data.MainType, "ZD", StringComparison.InvariantCultureIgnoreCase)
                                            Where data.InsulatingWidth = insulatingWidth
                                            Where data.Length = l
                                            Where data.Height = h
                                            Where data.M1 >= m1 OrElse data.M2 >= m2
                                            Where data.V1 >= v1 OrElse data.V2 >= v2
                                            Where data.ConcreteCover = concreteCover
                                            Select Convert(data)
                                            ).ToList()

        list.ForEach(Sub(e)
                         Me.setStaticForces(e, staticForces)
                         e.LoadFactor = loadFactor
                     End Sub)

        Return list.Where(Function(e) e.utiliz_M < 1.01 AndAlso e.utiliz_V < 1.01)

    End Function

    ''' <summary>
    ''' Unlike the other families, both requested moments must lie in the range spanned by M1 and
    ''' M2, and both shears in the range spanned by V1 and V2. Each pair is ordered with Min and Max
    ''' before IsBetweenII is applied, so column order does not matter.
    ''' </summary>
    Public Function GetMdElements(l As Double, h As Double, insulatingWidth As Contract.EInsulatingWidth, m1 As Double, m2 As Double, v1 As Double, v2 As Double, staticForces As Contract.IStaticForces, loadFactor As Double, concreteCover As Double) As IEnumerable(Of IHit2Element)
        Dim list As List(Of Hit2Element) = (From data In Repository
                                            Where String.Equals(data.MainType, "MD", StringComparison.InvariantCultureIgnoreCase)
                                            Where data.InsulatingWidth = insulatingWidth
                                            Where data.Length = l
                                            Where data.Height = h
                                            Where m1.IsBetweenII(Math.Min(data.M1, data.M2), Math.Max(data.M1, data.M2)) AndAlso m2.IsBetweenII(Math.Min(data.M1, data.M2), Math.Max(data.M1, data.M2))
                                            Where v1.IsBetweenII(Math.Min(data.V1, data.V2), Math.Max(data.V1, data.V2)) AndAlso v2.IsBetweenII(Math.Min(data.V1, data.V2), Math.Max(data.V1, data.V2))
                                            Where data.ConcreteCover = concreteCover
                                            Select Convert(data)
                                            ).ToList()

        list.ForEach(Sub(e)
                         Me.setStaticForces(e, staticForces)
                         e.LoadFactor = loadFactor
                     End Sub)

        Return list.Where(Function(e) e.utiliz_M < 1.01 AndAlso e.utiliz_V < 1.01)
    End Function

#Region " Helper "


#Region " Convert to Hit2Element "

    ''' <summary>
    ''' Type-independent fields are copied first, then the allowed loads and the name are derived
    ''' from MainType. An unrecognised MainType leaves the loads unset, while getName throws for it.
    ''' </summary>
    Private Function Convert(data As Hit2DataElement) As Hit2Element
        data.ThrowIfNull("data")

        Dim element As New Hit2Element

        element.h = data.Height
        element.Length = data.Length
        element.MainType = data.MainType
        element.h = data.Height

        Me.setAllowedLoads(element, data)
        Me.setName(element, data)

        Return element

    End Function

    ''' <summary>
    ''' The element receives staticForces.Clone rather than the argument itself. Select Case True
    ''' takes the first TypeOf that matches. Line forces are read in kN/m and kNm/m, point forces in
    ''' kN and kNm, and any other force type leaves both ratios unchanged.
    ''' </summary>
    Private Sub setStaticForces(element As Hit2Element, staticForces As Contract.IStaticForces)
        element.ThrowIfNull("element")
        staticForces.ThrowIfNull("staticForces")

        element.StaticForces = DirectCast(staticForces.Clone, Contract.IStaticForces)

        Select Case True
            Case TypeOf staticForces Is Contract.IHit2StaticForcesLine
                Dim sf As Contract.IHit2StaticForcesLine = DirectCast(staticForces, Contract.IHit2StaticForcesLine)
                element.Ved_Ratio = sf.maxV.Value(SellaVia.Measurement.Lineload.kN_m)
                element.Med_Ratio = sf.maxM.Value(SellaVia.Measurement.LineMoment.kNm_m)

            Case TypeOf staticForces Is Contract.IHit2StaticForcesPoint
                Dim sf As Contract.IHit2StaticForcesPoint = DirectCast(staticForces, Contract.IHit2StaticForcesPoint)
                element.Ved_Ratio = sf.maxV.Value(SellaVia.Measurement.Pointload.kN)
                element.Med_Ratio = sf.maxM.Value(SellaVia.Measurement.PointMoment.kNm)

        End Select

    End Sub

    ''' <summary>
    ''' Maps the catalogue columns to signed limits per family, matching the type case-insensitively
    ''' via ToLower. MV copies all four columns unchanged, DD negates M1 and V2, and ZD has zero
    ''' moment limits and a negated V2. MD takes M2 as the minus moment and M1 as the plus moment.
    ''' Unknown types set nothing.
    ''' </summary>
    Private Sub setAllowedLoads(element As Hit2Element, data As Hit2DataElement)
        element.ThrowIfNull("element")
        data.ThrowIfNull("data")

        Select Case data.MainType.ToLower()
            Case "mv"
                element.allow_Mminus = data.M1
                element.allow_Mplus = data.M2
                element.allow_Vminus = data.V1
                element.allow_Vplus = data.V2

            Case "zv"
                ' Zugmom. -> alle in Sg+
                element.allow_Mminus = -data.M1
                ' Zugmom. -> alle in Sg+
                element.allow_Vplus = data.V1
            Case "dd"
                element.allow_Mminus = -data.M1
                element.allow_Mplus = data.M2
                element.allow_Vplus = data.V1
                element.allow_Vminus = -data.V2
            Case "zd"
                element.allow_Mplus = 0.0
                element.allow_Mminus = 0.0
                element.allow_Vplus = data.V1
                element.allow_Vminus = -data.V2
            Case "md"
                element.allow_Mminus = data.M2
                element.allow_Mplus = data.M1
                element.allow_Vplus = data.V1
                element.allow_Vminus = data.V2
        End Select

    End Sub

    ''' <summary>
    ''' OnlyProductName uses the record's Name alone. The other options start from the generated
    ''' code, adding "-SK", and NameAsProperty also adds the product name in parentheses. Any other
    ''' value leaves Type untouched.
    ''' </summary>
    Private Sub setName(element As Hit2Element, data As Hit2DataElement)
        element.ThrowIfNull("element")
        data.ThrowIfNull("data")

        Select Case Me.NameOption
            Case ECustomElementNameOption.Original
                element.Type = Me.getName(data)
            Case ECustomElementNameOption.GarmelixVertrieb
                element.Type = $"{Me.getName(data)}-SK"
            Case ECustomElementNameOption.NameAsProperty
                element.Type = $"{Me.getName(data)}-SK ({data.Name})"
            Case ECustomElementNameOption.OnlyProductName
                element.Type = data.Name
        End Select
    End Sub

    ''' <summary>
    ''' Height and length are divided by ten and printed with formats 0 and 000, so Height 200 and
    ''' Length 300 give "-20-030-". Bar counts are zero-padded to two digits, so 8 becomes "08".
    ''' Which counts and which diameter appear depends on the family, and an unknown MainType raises
    ''' ArgumentException.
    ''' </summary>
    Private Function getName(data As Hit2DataElement) As String
        data.ThrowIfNull("data")

        Dim sESName As String = IIf(Me.IsEsType, "-ES", String.Empty)

        Dim retVal As String
        Select Case data.MainType.ToLower()
            Case "dd" : retVal = $"HIT-{data.InsulatingWidth} {data.MainType}-{data.Tensionbars:00}{ data.Shearbars:00}-{data.Height / 10.0:0}-{data.Length / 10.0:000}-{data.ConcreteCover:0}-{data.ShearbarDiameter:00}{sESName}"
            Case "mv" : retVal = $"HIT-{data.InsulatingWidth} {data.MainType}-{data.Tensionbars:00}{ data.CompoundShearBrackets:00}-{data.Height / 10.0:0}-{data.Length / 10.0:000}-{data.ConcreteCover:0}-{data.TensionbarDiameter:00}{sESName}"
            Case "zv" : retVal = $"HIT-{data.InsulatingWidth} {data.MainType}-{data.Shearbars:00}{ data.CompoundShearBrackets:00}-{data.Height / 10.0:0}-{data.Length / 10.0:000}-{data.ConcreteCover:0}-{data.ShearbarDiameter:00}{sESName}"
            Case "zd" : retVal = $"HIT-{data.InsulatingWidth} {data.MainType}-{data.Shearbars:00}{ data.CompoundShearBrackets:00}-{data.Height / 10.0:0}-{data.Length / 10.0:000}-{data.ConcreteCover:0}-{data.ShearbarDiameter:00}{sESName}"
            Case "md" : retVal = $"HIT-{data.InsulatingWidth} {data.MainType}-{data.Tensionbars:00}{ data.CompoundShearBrackets:00}-{data.Height / 10.0:0}-{data.Length / 10.0:000}-{data.ConcreteCover:0}-{data.TensionbarDiameter:00}{sESName}"

            Case Else : Throw New ArgumentException(NameOf(data))
        End Select

        Return retVal

    End Function

#End Region
#Region " Interpolation "

    ''' <summary>
    ''' Reduces an MV element to one pair of limits for the requested moment m and shear q. If both
    ''' the moment pair and the shear pair differ by no more than TOLERANCE, the larger value of
    ''' each pair is kept unchanged.
    ''' </summary>
    Private Sub interpolateMv(element As Hit2Element, m As Double, q As Double)
        Const TOLERANCE As Double = 0.001

        element.ThrowIfNull(NameOf(element))

        If Not String.Equals(element.MainType, "MV", StringComparison.InvariantCultureIgnoreCase) Then Throw New ArgumentException("Nur MV")

        Dim m_minus As Double = element.allow_Mminus
        Dim m_plus As Double = element.allow_Mplus
        Dim v_minus As Double = element.allow_Vminus
        Dim v_plus As Double = element.allow_Vplus

        Dim m_new As Double = m_minus
        Dim v_new As Double = v_minus
        m_new = Math.Max(m_minus, m_plus)
        v_new = Math.Max(v_minus, v_plus)

        ' Three cases follow. The load may fit under the minus point, or fit between the minus and
        ' plus moments with shear under the plus shear. Otherwise the limits are read off the line
        ' through (m_minus, v_minus) and (m_plus, v_plus).
        If Math.Abs(m_minus - m_plus) > TOLERANCE Or Math.Abs(v_minus - v_plus) > TOLERANCE Then

            If (Math.Abs(m) <= m_minus) AndAlso (q <= v_minus) Then
                v_new = v_minus
                m_new = m_minus
            ElseIf (m_minus < Math.Abs(m)) AndAlso (Math.Abs(m) <= m_plus) AndAlso (q <= v_plus) Then
                v_new = v_plus
                m_new = m_plus
            Else
                ' Example: with m_minus 10, m_plus 20, v_minus 50, v_plus 30, m -15 and q 45, this
                ' branch is reached. v_new = Min(50 - 2 * (15 - 10), 50) = 40 and m_new = Min(20 -
                ' 0.5 * (45 - 30), 20) = 12.5. Each result is capped at its corner value.
                v_new = Math.Min(v_minus - (((v_minus - v_plus) / (m_plus - m_minus)) * (-m - m_minus)), v_minus)
                m_new = Math.Min(m_plus - (((m_plus - m_minus) / (v_minus - v_plus)) * (q - v_plus)), m_plus)

                ' The quantity with the larger ratio to its interpolated limit keeps that limit,
                ' while the other is set to the requested magnitude. In the example 45 / 40 =
                ' 1.125 is below 15 / 12.5 = 1.2, so v_new becomes 45 and m_new stays 12.5.
                If Math.Abs(q / v_new) > Math.Abs(m / m_new) Then
                    m_new = Math.Abs(m)
                Else
                    v_new = Math.Abs(q)
                End If


            End If

        End If

        ' Limits are stored one-sided, with the moment negative and the shear positive and the
        ' other two zeroed, replacing what setAllowedLoads had mapped. The example ends with
        ' allow_Mminus -12.5 and allow_Vplus 45.
        element.allow_Mminus = -m_new
        element.allow_Mplus = 0.0
        element.allow_Vminus = 0.0
        element.allow_Vplus = v_new


    End Sub


#End Region

#End Region

#Region " IHitDataElementFactory "

#End Region

End Class
