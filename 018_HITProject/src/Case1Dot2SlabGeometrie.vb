' Adds a slab width B, a Linear starting at 3 m, to the CaseSlabGeomerie inputs. It carries B
' through unit-based property access, millimetre XML and a keyed dictionary snapshot, and each
' override handles the base values first.
Imports SellaVia.Measurement

<Serializable>
<HitGeometryAttribute(2, "Case1_2", "All")>
Public Class Case1Dot2SlabGeometrie
    Inherits CaseSlabGeomerie

    Private mB As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(3.0, Linear.m)
    Default Public Property B(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mB.Value(unit)
        End Get
        Set(value As Double)
            ' Comparing in the caller's unit means setting the current value again raises no
            ' OnPropertyChanged.
            If mB.Value(unit) <> value Then
                mB.Value(unit) = value
                OnPropertyChanged("B")
            End If
        End Set
    End Property

    Public Overrides Function GetXMLValues() As String
        ' Format "0.#" keeps at most one decimal, so 3 m is written as "3000" and 1234.56 mm as
        ' "1234.6".
        Return MyBase.GetXMLValues() + SellaVia.XML.ValueString("B", mB.Value(Linear.mm).ToString("0.#"))
    End Function

    Public Overrides Sub SetXMLValues(xmlNode As Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        mB.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("B"), "value", 3000.0)
    End Sub

#Region "Private helper functions"

    ''' <summary>
    ''' Get the values set to CaseGemetry of the shape
    ''' </summary>
    ''' <remarks>dictionary().Add(String,Object)</remarks>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)
        Dim key = GetType(CaseSlabGeomerie).ToString & ".mB"
        ' The CaseSlabGeomerie-based key matches the ".mB" key of the other slab cases, and
        ' removing it first keeps IDictionary.Add from throwing on an existing key.
        If dictionary.Contains(key) Then dictionary.Remove(key)
        dictionary.Add(key, mB.Clone)


    End Sub

    ''' <summary>
    ''' Set the values of CaseGemetry of the shape
    ''' </summary>
    ''' <param name="dictionary">Dictionay &lt;string, obj&gt;</param>
    ''' <remarks>Use dictionary("key")</remarks>
    Public Overrides Sub setValues(dictionary As IDictionary, args As ComponentModel.PropertyChangedEventArgs)

        MyBase.setValues(dictionary, args)

        Dim key = GetType(CaseSlabGeomerie).ToString & ".mB"
        ' A missing key leaves mB unchanged, and no change notification is raised here.
        If dictionary.Contains(key) Then mB = DirectCast(dictionary(key), Linear).Clone


    End Sub

#End Region

End Class
