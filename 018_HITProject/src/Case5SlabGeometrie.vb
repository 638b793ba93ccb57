' Adds two lengths, Lkx and Lky, each starting at 0.8 m, to the Case2 slab inputs. Both are
' carried after all inherited values through the millimetre XML and the dictionary snapshot.
Imports SellaVia.Measurement

<Serializable>
<HitGeometryAttribute(2, "Case5", "All")>
Public Class Case5SlabGeometrie
    Inherits Case2SlabGeometrie
    Private mLkx As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(0.8, Linear.m)
    ''' <summary>
    ''' As the Default property, Lkx takes the place of the inherited B, so obj(unit) on this class
    ''' reads Lkx, while Lky must be named.
    ''' </summary>
    Default Public Property Lkx(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mLkx.Value(unit)
        End Get
        Set(value As Double)
            ' Only a value that differs in the caller's unit is stored and announced with
            ' OnPropertyChanged("Lkx").
            If mLkx.Value(unit) <> value Then
                mLkx.Value(unit) = value
                OnPropertyChanged("Lkx")
            End If
        End Set
    End Property

    Private mLky As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(0.8, Linear.m)
    Public Property Lky(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mLky.Value(unit)
        End Get
        Set(value As Double)
            If mLky.Value(unit) <> value Then
                mLky.Value(unit) = value
                OnPropertyChanged("Lky")
            End If
        End Set
    End Property

    Public Overrides Function GetXMLValues() As String
        ' Lkx and then Lky follow Case2's B, L, tx and ty, each written with at most one decimal,
        ' so 0.8 m appears as "800".
        Return MyBase.GetXMLValues() & SellaVia.XML.ValueString("Lkx", mLkx.Value(Linear.mm).ToString("0.#")) & SellaVia.XML.ValueString("Lky", mLky.Value(Linear.mm).ToString("0.#"))
    End Function

    Public Overrides Sub SetXMLValues(xmlNode As Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        ' The 800 mm fallbacks equal the 0.8 m starting values.
        mLkx.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("Lkx"), "value", 800.0)
        mLky.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("Lky"), "value", 800.0)
    End Sub

    ''' <summary>
    ''' Get the values set to CaseGemetry of the shape
    ''' </summary>
    ''' <remarks>dictionary().Add(String,Object)</remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)
        ' Both keys are removed before either Add, so calling again with the same dictionary does
        ' not make IDictionary.Add throw on an existing key.
        Dim key = GetType(CaseSlabGeomerie).ToString & ".mLkx"
        If dictionary.Contains(key) Then dictionary.Remove(key)
        key = GetType(CaseSlabGeomerie).ToString & ".mLky"
        If dictionary.Contains(key) Then dictionary.Remove(key)

        dictionary.Add(GetType(CaseSlabGeomerie).ToString & ".mLkx", mLkx.Clone)
        dictionary.Add(GetType(CaseSlabGeomerie).ToString & ".mLky", mLky.Clone)

    End Sub

    ''' <summary>
    ''' Set the values of CaseGemetry of the shape
    ''' </summary>
    ''' <param name="dictionary">Dictionay &lt;string, obj&gt;</param>
    ''' <remarks>Use dictionary("key")</remarks>
    Public Overrides Sub setValues(dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)

        Dim key = GetType(CaseSlabGeomerie).ToString & ".mLkx"
        ' Each field is replaced by a Clone of its entry only when the key exists; otherwise it
        ' keeps its value, and no change notification is raised.
        If dictionary.Contains(key) Then mLkx = dictionary(key).Clone
        key = GetType(CaseSlabGeomerie).ToString & ".mLky"
        If dictionary.Contains(key) Then mLky = dictionary(key).Clone

    End Sub

End Class
