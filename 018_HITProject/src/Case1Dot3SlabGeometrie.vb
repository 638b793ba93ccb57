' Extends the slab inputs with a width B and an integer Count, and writes both to XML and to the
' dictionary snapshot after the base values.
Imports SellaVia.Measurement

<Serializable>
<HitGeometryAttribute(2, "Case1_3", "All")>
Public Class Case1Dot3SlabGeometrie
    Inherits CaseSlabGeomerie

    ''' <summary>
    ''' A new instance starts at 0, but SetXMLValues passes 1 as the fallback for Count.
    ''' </summary>
    Private mCount As Integer = 0
    Private mB As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.0, Linear.m)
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

    Public Property Count As Integer
        Get
            Return mCount
        End Get
        Set(value As Integer)
            If mCount <> value Then
                mCount = value
                OnPropertyChanged("Count")
            End If
        End Set
    End Property

#Region "Private helper functions"
    Public Overrides Function GetXMLValues() As String
        ' Count is written before B, and format "0" gives a plain integer such as "4".
        Return MyBase.GetXMLValues() & SellaVia.XML.ValueString("Count", mCount.ToString("0")) & SellaVia.XML.ValueString("B", mB.Value(Linear.mm).ToString("0.#"))
    End Function

    Public Overrides Sub SetXMLValues(xmlNode As Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        mCount = SellaVia.XML.GetAttributes(Of Integer)(xmlNode.SelectSingleNode("Count"), "value", 1)
        mB.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("B"), "value", 3000.0)
    End Sub

    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)
        ' The Count key takes its prefix from MyBase.ToString, unlike the CaseSlabGeomerie
        ' type-name prefix used for B, and removing it first keeps IDictionary.Add from throwing
        ' on a repeated key.
        Dim key = MyBase.ToString & ".mCount"
        If dictionary.Contains(key) Then dictionary.Remove(key)
        dictionary.Add(key, mCount)

        key = GetType(CaseSlabGeomerie).ToString & ".mB"
        If dictionary.Contains(key) Then dictionary.Remove(key)
        dictionary.Add(key, mB.Clone)
    End Sub

    Public Overrides Sub setValues(dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)

        Dim key = MyBase.ToString & ".mCount"
        ' The stored Object is converted to Integer on assignment, and a missing key leaves Count
        ' as it was without raising a notification.
        If dictionary.Contains(key) Then mCount = dictionary(key)

        key = GetType(CaseSlabGeomerie).ToString & ".mB"
        If dictionary.Contains(key) Then mB = dictionary(key).Clone
    End Sub
#End Region

End Class
