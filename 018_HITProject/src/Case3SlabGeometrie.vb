' Adds a further length Lk, starting at 0.5 m, to the Case2 slab inputs, and places it after all
' Case2 and base values in the XML and the dictionary snapshot.
Imports SellaVia.Measurement

<Serializable>
<HitGeometryAttribute(2, "Case3", "All")>
Public Class Case3SlabGeometrie
    Inherits Case2SlabGeometrie
    Private mLk As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(0.5, Linear.m)
    ''' <summary>
    ''' Declaring Lk as Default makes it this class's default property in place of the inherited B,
    ''' so obj(unit) here reads Lk.
    ''' </summary>
    Default Public Property Lk(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mLk.Value(unit)
        End Get
        Set(value As Double)
            If mLk.Value(unit) <> value Then
                mLk.Value(unit) = value
                OnPropertyChanged("Lk")
            End If
        End Set
    End Property

    Public Overrides Function GetXMLValues() As String
        ' Lk is written last, after Case2's ty element, so 0.5 m appears as "500".
        Return MyBase.GetXMLValues() + SellaVia.XML.ValueString("Lk", mLk.Value(Linear.mm).ToString("0.#"))
    End Function

    Public Overrides Sub SetXMLValues(xmlNode As Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        ' The 500 mm fallback equals the 0.5 m starting value.
        mLk.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("Lk"), "value", 500.0)
    End Sub

#Region "Private helper functions"

    ''' <summary>
    ''' Get the values set to CaseGemetry of the shape
    ''' </summary>
    ''' <remarks>dictionary().Add(String,Object)</remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)
        ' The key carries the CaseSlabGeomerie prefix like the inherited entries, and it is
        ' removed first so IDictionary.Add cannot hit a duplicate.
        Dim key = GetType(CaseSlabGeomerie).ToString & ".mLk"
        If dictionary.Contains(key) Then dictionary.Remove(key)
        dictionary.Add(key, mLk.Clone)

    End Sub

    ''' <summary>
    ''' Set the values of CaseGemetry of the shape
    ''' </summary>
    ''' <param name="dictionary">Dictionay &lt;string, obj&gt;</param>
    ''' <remarks>Use dictionary("key")</remarks>
    Public Overrides Sub setValues(dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        Dim key = GetType(CaseSlabGeomerie).ToString & ".mLk"
        ' A missing key leaves Lk unchanged.
        If dictionary.Contains(key) Then mLk = dictionary(key).Clone

    End Sub

#End Region

End Class
