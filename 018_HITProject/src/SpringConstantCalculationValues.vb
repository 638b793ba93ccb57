' Stores a member's length, width, depth and elastic modulus and derives an axial spring constant
' (GetCvz) and a rotational one (GetCm) from them. Constraint chooses between a fixed and a pinned
' far end. Values persist through XML in mm and MN/m² and are computed in m and kN/m².
Imports SellaVia
Imports SellaVia.Data
Imports SellaVia.Measurement

<Serializable()> _
Public Class SpringConstantCalculationValues
Implements IDataXMLValues

Private _l As Linear = Linear.Create(0.0)
Private _b As Linear = Linear.Create(0.0)
Private _d As Linear = Linear.Create(0.0)
Private _E As Distributedload = Distributedload.Create(0.0)
Private _Constraint As Boolean = False

''' <summary>
''' Setters write only when the value differs in the requested unit; as the default property, l can
''' be read as values(Linear.mm).
''' </summary>
Default Property l(ByVal unit As MeasurementUnit(Of Linear)) As Double
Get
Return _l.Value(unit)
End Get
Set(ByVal value As Double)
If _l.Value(unit) <> value Then
	_l.Value(unit) = value
End If
End Set
End Property
Property b(ByVal unit As MeasurementUnit(Of Linear)) As Double
Get
Return _b.Value(unit)
End Get
Set(ByVal value As Double)
If _b.Value(unit) <> value Then
	_b.Value(unit) = value
End If
End Set
End Property
Property d(ByVal unit As MeasurementUnit(Of Linear)) As Double
Get
Return _d.Value(unit)
End Get
Set(ByVal value As Double)
If _d.Value(unit) <> value Then
	_d.Value(unit) = value
End If
End Set
End Property
Property E(ByVal unit As MeasurementUnit(Of Distributedload)) As Double
Get
Return _E.Value(unit)
End Get
Set(ByVal value As Double)
If _E.Value(unit) <> value Then
	_E.Value(unit) = value
End If
End Set
End Property
Property Constraint As Boolean
Get
Return _Constraint
End Get
Set(ByVal value As Boolean)
_Constraint = value
End Set
End Property

Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
Dim builder As New System.Text.StringBuilder()
' Lengths are rounded to 0.1 mm and E to 0.0001 MN/m² when saving, e.g. 123.46 mm is stored as
' 123.5, so a reload can differ slightly from the values in memory.
builder.Append(XML.ValueString("l", _l.Value(Linear.mm).ToString("0.#")))
builder.Append(XML.ValueString("b", _b.Value(Linear.mm).ToString("0.#")))
builder.Append(XML.ValueString("d", _d.Value(Linear.mm).ToString("0.#")))
builder.Append(XML.ValueString("E", _E.Value(Distributedload.MN_m2).ToString("0.####")))
builder.Append(XML.ValueString("Constraint", _Constraint.ToString))
Return builder.ToString
End Function

Public Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
If xmlNode Is Nothing Then Exit Sub
' Reads the same element names directly under the given node, in the units GetXMLValues used.
Me._l.Value(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("l"), "value")
Me._b.Value(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("b"), "value")
Me._d.Value(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("d"), "value")
Me._E.Value(Distributedload.MN_m2) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("E"), "value")
Me._Constraint = GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("Constraint"), "value")
End Sub

Public Function GetCvz() As Double
If _l.Value(Linear.m) > 0.0 Then
' Axial stiffness E*b*d/l in kN/m: with E = 30000 MN/m² (3e7 kN/m²), b = d = 0.2 m and l = 1 m the
' result is 1.2e6 kN/m. A zero or negative length yields 0 instead of dividing.
GetCvz = _E.Value(Distributedload.kN_m2) * _b.Value(Linear.m) * _d.Value(Linear.m) / _l.Value(Linear.m)
Else
GetCvz = 0.0
End If
End Function

Public Function GetCm() As Double
' J is the rectangle's second moment of area b*d³/12, which is 1.333e-4 m⁴ for b = d = 0.2 m. With
' E = 3e7 kN/m² and l = 1 m that gives 3EJ/l = 12000 kNm for a pinned far end, or 4EJ/l = 16000
' kNm with Constraint set.
Dim J As Double = _b.Value(Linear.m) * _d.Value(Linear.m) ^ 3 / 12.0
If _l.Value(Linear.m) <= 0.0 Then
Return 0.0
ElseIf _Constraint Then
Return 4.0 * _E.Value(Distributedload.kN_m2) * J / _l.Value(Linear.m)
Else
Return 3.0 * _E.Value(Distributedload.kN_m2) * J / _l.Value(Linear.m)
End If
End Function

End Class
