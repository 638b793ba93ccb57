''' <summary>The HIT2 resistance search over a design-code catalogue (030 HitSearchConnection, used by 025).</summary>
Public Interface IHitSearch
    ''' <summary>
    ''' Only this generic query takes the main types as a ParamArray, so it can be called with none,
    ''' one or several; the typed queries below fix the element kind by their name and take an
    ''' insulating width instead.
    ''' </summary>
    Function GetResistances(concreteName As String, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double, ParamArray maintype As String()) As IEnumerable(Of IHitElementWithResistance)
    Function GetResistancesMvx(concreteName As String, insulatingWidth As EInsulatingWidth, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double) As IEnumerable(Of IHitElementWithResistance)
    Function GetResistancesMvxl(concreteName As String, insulatingWidth As EInsulatingWidth, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double) As IEnumerable(Of IHitElementWithResistance)
    Function GetResistancesDd(concreteName As String, insulatingWidth As EInsulatingWidth, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double) As IEnumerable(Of IHitElementWithResistance)
    ''' <summary>
    ''' The ZVX query takes one moment and one shear value (m, q), not the m1/m2/v1/v2 pairs.
    ''' </summary>
    Function GetResistancesZvx(concreteName As String, insulatingWidth As EInsulatingWidth, height As Double, length As Double, m As Double, q As Double, checkFallbackResistance As Boolean) As IEnumerable(Of IHitElementWithResistance)
    ''' <summary>
    ''' The ZDX query takes a v_min/v_max range instead of moments. Only the ZVX, ZDX, DDL and DVL
    ''' queries take checkFallbackResistance, which pairs with FallbackResistance and
    ''' IsFallbackResistance on each result.
    ''' </summary>
    Function GetResistancesZdx(concreteName As String, insulatingWidth As EInsulatingWidth, height As Double, length As Double, v_min As Double, v_max As Double, checkFallbackResistance As Boolean) As IEnumerable(Of IHitElementWithResistance)
    ''' <summary>
    ''' Several Double parameters follow one another here, so swapped arguments still compile; named
    ''' arguments keep height, length and the force values apart.
    ''' </summary>
    Function GetResistancesDdl(concreteName As String, insulatingWidth As EInsulatingWidth, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double, checkFallbackResistance As Boolean) As IEnumerable(Of IHitElementWithResistance)
    Function GetResistancesDvl(concreteName As String, insulatingWidth As EInsulatingWidth, height As Double, length As Double, m1 As Double, m2 As Double, v1 As Double, v2 As Double, checkFallbackResistance As Boolean) As IEnumerable(Of IHitElementWithResistance)
End Interface

''' <summary>The HT (horizontal) resistance search.</summary>
Public Interface IHtSearch
    ''' <summary>
    ''' The parameter order differs from IHitSearch: the insulating width comes first and the
    ''' concrete name second.
    ''' </summary>
    Function GetResistances(insulatingWidth As EInsulatingWidth, concrete As String, elementHeight As Double, concreteCover As Double, hrdParallel As Double, hrdPerpendicular As Double, mrd As Double) As IEnumerable(Of IHitHtResistance)
End Interface

''' <summary>The SC resistance search by section.</summary>
Public Interface IScSearch
    ''' <summary>
    ''' Here height comes before the concrete name, and ved, med_minus and med_plus pair by name
    ''' with Vrd, Mrd_Minus and Mrd_Plus of the returned section.
    ''' </summary>
    Function GetResistanceBySectionAOnly(height As Double, concreteName As String, insulatingWidth As EInsulatingWidth, ved As Double, med_minus As Double, med_plus As Double) As IEnumerable(Of IHitScResistance)
    Function GetResistanceBySectionBOnly(height As Double, concreteName As String, insulatingWidth As EInsulatingWidth, ved As Double, med_minus As Double, med_plus As Double) As IEnumerable(Of IHitScResistance)
End Interface

''' <summary>One catalogue element with its resistances, as the 031 factories read it.</summary>
Public Interface IHitElementWithResistance
    ReadOnly Property MainType As String
    ReadOnly Property Csb As Integer
    ReadOnly Property Tb As Integer
    ReadOnly Property Sb As Integer
    ReadOnly Property ShearbarDiameter As Double
    ReadOnly Property Exclude50 As Boolean
    ReadOnly Property Exclude25 As Boolean
    ''' <summary>
    ''' Height and M1 to V2 carry the same names as the query parameters, so a result can be
    ''' compared value by value with what was asked for.
    ''' </summary>
    ReadOnly Property Height As Double
    ReadOnly Property M1 As Double
    ReadOnly Property M2 As Double
    ReadOnly Property V1 As Double
    ReadOnly Property V2 As Double
    ReadOnly Property FallbackResistance As IHitResistance
    ''' <summary>
    ''' This flag tells a caller whether the entry is a fallback resistance; FallbackResistance
    ''' holds that resistance itself.
    ''' </summary>
    ReadOnly Property IsFallbackResistance As Boolean
End Interface

''' <summary>An SC element designation with the section resistances found for it.</summary>
Public Interface IHitScResistance
    ReadOnly Property ElementName As String
    ''' <summary>
    ''' Each result carries the resistances of just one section, the one the query method chose.
    ''' </summary>
    ReadOnly Property Section As IHitScResistanceSection
End Interface

''' <summary>The resistances of one SC section.</summary>
Public Interface IHitScResistanceSection
    ReadOnly Property Vrd As Double
    ReadOnly Property Mrd_Minus As Double
    ReadOnly Property Mrd_Plus As Double
End Interface
