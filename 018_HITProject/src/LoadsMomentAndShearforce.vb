' Holds a line moment m and a line load q for a load case, both unit-aware, with defaults of -20
' kNm/m and 20 kN/m. Properties read and write in a caller-supplied unit and raise PropertyChanged
' only on an actual change, while XML export and import use kNm/m and kN/m. getValues and
' setValues pass the two measurement objects through an IDictionary under keys built from this
' class's full type name, so the state can be carried out and restored later.
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement
Imports System.ComponentModel
Imports System.Xml

<Serializable()>
<HitLoad(1, "Case1_1, Case1_2", _
    "All \" _
        + "-DIN 1045-1 HIT2 \" _
        + "-SIA 262 HIT2 \" _
        + "-CZ HIT2 \" _
        + "-CZ EC2 HIT2 \" _
        + "-BEL HIT2 \" _
        + "-BS HIT2 \" _
        + "-SWE HIT2" _
        + "\-SWE EC2 HIT2 " _
        + "\-EC2 CZ HIT2 \" _
        + "-PL HIT2 \" _
        + "-NL HIT2 \" _
        + "-A HIT2 \" _
        + "-ETA HIT2 \" _
        + "-US HIT2")>
Public Class LoadsMomentAndShearforce
    Implements ILoadData
    Implements IModel

    ''' <summary>
    ''' These are the same defaults that SetXMLValues passes when it reads the q and m nodes.
    ''' </summary>
    Private _m As LineMoment = LineMoment.Create(-20, LineMoment.kNm_m)
    Private _q As Lineload = Lineload.Create(20, Lineload.kN_m)
    ''' <summary>
    ''' This is the default property, so obj(Lineload.kN_m) reads q. The setter compares in the
    ''' caller's unit and raises "LoadsMomentAndShearforce.q" only on a real change.
    ''' </summary>
    Default Public Property q(ByVal unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _q.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _q.Value(unit) <> value Then
                _q.Value(unit) = value
                OnPropertyChanged("q")
            End If
        End Set
    End Property
    Public Property m(ByVal unit As MeasurementUnit(Of LineMoment)) As Double
        Get
            Return _m.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _m.Value(unit) <> value Then
                _m.Value(unit) = value
                OnPropertyChanged("m")
            End If
        End Set
    End Property
    Public Event PropertyChanged As PropertyChangedEventHandler Implements IModel.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub


    Public Function GetXMLValues() As String Implements ILoadData.GetXMLValues
        Return SellaVia.XML.ValueString("q", Me._q.Value(Lineload.kN_m).ToString("0.#####")) & SellaVia.XML.ValueString("m", Me._m.Value(LineMoment.kNm_m).ToString("0.#####"))
    End Function

    Public Sub SetXMLValues(ByVal xmlNode As XmlNode) Implements ILoadData.SetXMLValues
        ' Reads the "value" attribute of the child elements named q and m, and assigns the fields
        ' directly, so no PropertyChanged is raised.
        Me._q.Value(Lineload.kN_m) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("q"), "value", 20)
        Me._m.Value(LineMoment.kNm_m) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("m"), "value", -20)
    End Sub

    Public Overridable Sub getValues(ByRef dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements ILoadData.getValues
        ' Keys use GetType(LoadsMomentAndShearforce) rather than the runtime type, so subclasses
        ' overriding these methods share the same keys. Existing entries are removed first because
        ' IDictionary.Add throws on a duplicate key.
        If dictionary.Contains(GetType(LoadsMomentAndShearforce).ToString + ("._m")) Then
            dictionary.Remove(GetType(LoadsMomentAndShearforce).ToString + ("._m"))
        End If
        If dictionary.Contains(GetType(LoadsMomentAndShearforce).ToString + ("._q")) Then
            dictionary.Remove(GetType(LoadsMomentAndShearforce).ToString + ("._q"))
        End If
        dictionary.Add(GetType(LoadsMomentAndShearforce).ToString & ("._m"), Me._m)
        dictionary.Add(GetType(LoadsMomentAndShearforce).ToString & ("._q"), Me._q)
    End Sub

    Public Overridable Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements ILoadData.setValues
        If dictionary.Contains(GetType(LoadsMomentAndShearforce).ToString + ("._m")) Then
            ' Replaces the field with the dictionary's object. A missing key keeps the current
            ' value, an entry of another type makes CType throw InvalidCastException, and no
            ' PropertyChanged is raised here.
            Me._m = CType(dictionary.Item(GetType(LoadsMomentAndShearforce).ToString + ("._m")), LineMoment)
        End If
        If dictionary.Contains(GetType(LoadsMomentAndShearforce).ToString + ("._q")) Then
            Me._q = CType(dictionary.Item(GetType(LoadsMomentAndShearforce).ToString + ("._q")), Lineload)
        End If
    End Sub

End Class
