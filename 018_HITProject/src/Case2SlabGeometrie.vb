' Describes a slab case with width B, length L and two thicknesses tx and ty, each a Linear with
' its own unit-indexed property. Values stay as measurements and are converted on demand, so
' callers can use any Linear unit. GetXMLValues and SetXMLValues exchange all four in millimetres,
' and getValues and setValues copy them to and from a dictionary under CaseSlabGeomerie-prefixed
' keys. Case3, Case4 and Case5 derive from this class and build on these overrides.
Imports SellaVia.Measurement

<Serializable>
<HitGeometryAttribute(2, "Case2", "All")>
Public Class Case2SlabGeometrie
    Inherits CaseSlabGeomerie

    Private mB As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.0, Linear.m)
    ''' <summary>
    ''' B is the Default property, so obj(unit) reads or writes B unless a subclass declares another
    ''' default.
    ''' </summary>
    Default Public Property B(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mB.Value(unit)
        End Get
        Set(value As Double)
            If mB.Value(unit) <> value Then
                mB.Value(unit) = value
                OnPropertyChanged("B")
            End If
        End Set
    End Property

    Private mL As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(2.0, Linear.m)
    Public Property L(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mL.Value(unit)
        End Get
        Set(value As Double)
            If mL.Value(unit) <> value Then
                mL.Value(unit) = value
                OnPropertyChanged("L")
            End If
        End Set
    End Property

    Private mty As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(8.0, Linear.cm)
    Public Property ty(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mty.Value(unit)
        End Get
        Set(value As Double)
            If mty.Value(unit) <> value Then
                mty.Value(unit) = value
                OnPropertyChanged("ty")
            End If
        End Set
    End Property

    Private mtx As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(8.0, Linear.cm)
    Public Property tx(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mtx.Value(unit)
        End Get
        Set(value As Double)
            If mtx.Value(unit) <> value Then
                mtx.Value(unit) = value
                OnPropertyChanged("tx")
            End If
        End Set
    End Property

    Public Overrides Function GetXMLValues() As String
        ' Elements are written as B, L, tx and ty after the base fragment, each in millimetres
        ' with at most one decimal, so 8 cm becomes "80".
        Return MyBase.GetXMLValues() + SellaVia.XML.ValueString("B", mB.Value(Linear.mm).ToString("0.#")) + SellaVia.XML.ValueString("L", mL.Value(Linear.mm).ToString("0.#")) + SellaVia.XML.ValueString("tx", mtx.Value(Linear.mm).ToString("0.#")) + SellaVia.XML.ValueString("ty", mty.Value(Linear.mm).ToString("0.#"))
    End Function

    Public Overrides Sub SetXMLValues(xmlNode As Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        mB.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("B"), "value", 3000.0)
        mL.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("L"), "value", 2000.0)
        ' The fallbacks for tx and ty are 100 mm, while a new instance starts both at 80 mm. The B
        ' and L fallbacks of 3000 and 2000 mm match their 3 m and 2 m starting values.
        mtx.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("tx"), "value", 100.0)
        mty.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("ty"), "value", 100.0)
    End Sub

    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)
        ' All four keys are removed before any Add, because IDictionary.Add throws on a key that
        ' is already present, such as one left by an earlier call.
        Dim key = GetType(CaseSlabGeomerie).ToString & ".mB"
        If dictionary.Contains(key) Then dictionary.Remove(key)
        key = GetType(CaseSlabGeomerie).ToString & ".mL"
        If dictionary.Contains(key) Then dictionary.Remove(key)
        key = GetType(CaseSlabGeomerie).ToString & ".mty"
        If dictionary.Contains(key) Then dictionary.Remove(key)
        key = GetType(CaseSlabGeomerie).ToString & ".mtx"
        If dictionary.Contains(key) Then dictionary.Remove(key)

        ' The keys share the CaseSlabGeomerie prefix, so the ".mB" entry is the same one the Case1
        ' variants use, and each entry is a Clone of its field.
        dictionary.Add(GetType(CaseSlabGeomerie).ToString & ".mB", mB.Clone)
        dictionary.Add(GetType(CaseSlabGeomerie).ToString & ".mL", mL.Clone)
        dictionary.Add(GetType(CaseSlabGeomerie).ToString & ".mty", mty.Clone)
        dictionary.Add(GetType(CaseSlabGeomerie).ToString & ".mtx", mtx.Clone)

    End Sub

    Public Overrides Sub setValues(dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        Dim key = GetType(CaseSlabGeomerie).ToString & ".mB"
        ' Each field is replaced only when its key exists; missing keys keep their current values,
        ' and no change notification is raised.
        If dictionary.Contains(key) Then mB = dictionary(key).Clone
        key = GetType(CaseSlabGeomerie).ToString & ".mL"
        If dictionary.Contains(key) Then mL = dictionary(key).Clone
        key = GetType(CaseSlabGeomerie).ToString & ".mty"
        If dictionary.Contains(key) Then mty = dictionary(key).Clone
        key = GetType(CaseSlabGeomerie).ToString & ".mtx"
        If dictionary.Contains(key) Then mtx = dictionary(key).Clone
    End Sub

End Class
