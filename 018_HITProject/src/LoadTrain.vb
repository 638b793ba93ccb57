' Holds the editable parameters of two kinds of load: LoadTrain, with lengths a and l and a line
' load q, and SnowLoad, with a load per area s0. LoadTrainSWE differs from LoadTrain only in its
' start values and dictionary keys. Each value is stored as a unit-aware measurement and read or
' written through properties indexed by unit, which convert on the fly and raise PropertyChanged
' only on a real change. State leaves and returns in two ways. GetXMLValues and SetXMLValues turn
' it into and out of an XML fragment in fixed units. getValues and setValues copy the measurement
' objects into and out of a shared dictionary under keys qualified by type name.
Imports SellaVia
Imports FentaVan
Imports SellaVia.Measurement
Imports System.ComponentModel
Imports HIT.Services
Imports FentaVan.Extensions
<Serializable>
<HitLoad(2, "Case2, Case3, Case4, Case5, Case6", "NL, NL HIT2")>
Public Class LoadTrain
    Implements SellaVia.Common.IModel
    Implements ILoadData
    ''' <summary>
    ''' Starting values are a = 0.1 m, l = 1 m and q = 5 kN/m; LoadTrainSWE runs this constructor
    ''' first and then replaces a and q.
    ''' </summary>
    Public Sub New()

        Me.m_a = MeasurementBase(Of SellaVia.Measurement.Linear, SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Linear)).Create(0.1, SellaVia.Measurement.Linear.m)
        Me.m_l = MeasurementBase(Of SellaVia.Measurement.Linear, SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Linear)).Create(1, SellaVia.Measurement.Linear.m)
        Me.m_q = MeasurementBase(Of SellaVia.Measurement.Lineload, SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Lineload)).Create(5, SellaVia.Measurement.Lineload.kN_m)
    End Sub
#Region "Abstand der Achsen"
    ''' <summary>
    ''' As the default property, an instance can be indexed directly with a unit, so
    ''' train(Linear.mm) gives 100 for the start value of 0.1 m. The setter compares in the given
    ''' unit before writing, so writing an equal value raises no event.
    ''' </summary>
    Default Public Property a(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me.m_a.Value(unit)
        End Get
        Set(value As Double)
            If Not Me.m_a.Value(unit) = value Then
                Me.m_a.Value(unit) = value
                OnPropertyChanged("a")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Protected so that LoadTrainSWE's constructor can replace it; getValues hands out this
    ''' object, and setValues may swap it for one taken from the dictionary.
    ''' </summary>
    Protected m_a As Linear
#End Region
#Region "Abstand Lastuebergabe"
    Public Property l(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me.m_l.Value(unit)
        End Get
        Set(value As Double)
            If Not Me.m_l.Value(unit) = value Then
                Me.m_l.Value(unit) = value
                OnPropertyChanged("l")
            End If
        End Set
    End Property
    Protected m_l As Linear
#End Region
#Region "Lastgroesse"
    Public Property q(ByVal unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return Me.m_q.Value(unit)
        End Get
        Set(value As Double)
            If Not Me.m_q.Value(unit) = value Then
                Me.m_q.Value(unit) = value
                OnPropertyChanged("q")
            End If
        End Set
    End Property
    Protected m_q As Lineload
#End Region

    ''' <summary>
    ''' Writes all three values in fixed units, lengths in mm and q in kN/m. The "0.#" format keeps
    ''' at most one decimal, so 0.12345 m becomes "123.5" and finer detail is lost on a round trip,
    ''' while q keeps up to five decimals.
    ''' </summary>
    Public Function GetXMLValues() As String Implements ILoadData.GetXMLValues
        Dim strResult = String.Empty
        strResult = SellaVia.XML.ValueString("LoadTrain",
                                           "a", Me.m_a.Value(Linear.mm).ToString("0.#"),
                                           "l", Me.m_l.Value(Linear.mm).ToString("0.#"),
                                           "q", Me.m_q.Value(Lineload.kN_m).ToString("0.#####"))
        Return strResult
    End Function

    ''' <summary>
    ''' Reads back the fragment written by GetXMLValues; without a LoadTrain child nothing changes.
    ''' A missing attribute falls back to 100 mm, 1000 mm or 5 kN/m, the base constructor's values,
    ''' and this holds for LoadTrainSWE too. Values go straight into the fields, so no
    ''' PropertyChanged is raised.
    ''' </summary>
    Public Sub SetXMLValues(xmlNode As System.Xml.XmlNode) Implements ILoadData.SetXMLValues
        Dim node As System.Xml.XmlNode = xmlNode.SelectSingleNode("LoadTrain")
        If Not node Is Nothing Then
            Me.m_a.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(node, "a", 100)
            Me.m_l.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(node, "l", 1000)
            Me.m_q.Value(Lineload.kN_m) = SellaVia.XML.GetAttributes(Of Double)(node, "q", 5)
        End If
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IModel.PropertyChanged
    ''' <summary>
    ''' The event name carries the runtime type, so a change of a on a LoadTrainSWE is reported as
    ''' "LoadTrainSWE.a", not "LoadTrain.a".
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub

    ''' <summary>
    ''' Publishes the three measurement objects under keys built from the full name of LoadTrain
    ''' plus "._a", "._l" and "._q". An existing key is removed first because IDictionary.Add throws
    ''' on a duplicate key, so repeated calls overwrite rather than fail.
    ''' </summary>
    Public Overridable Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs) Implements ILoadData.getValues
        If dictionary.Contains(GetType(LoadTrain).ToString + "._a") = True Then
            dictionary.Remove(GetType(LoadTrain).ToString + "._a")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._l") = True Then
            dictionary.Remove(GetType(LoadTrain).ToString + "._l")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._q") = True Then
            dictionary.Remove(GetType(LoadTrain).ToString + "._q")
        End If

        dictionary.Add(GetType(LoadTrain).ToString + "._a", Me.m_a)
        dictionary.Add(GetType(LoadTrain).ToString + "._l", Me.m_l)
        dictionary.Add(GetType(LoadTrain).ToString + "._q", Me.m_q)
    End Sub

    ''' <summary>
    ''' Takes back only the keys that are present and leaves the other fields as they are. Each
    ''' stored object replaces its field as a whole, and no PropertyChanged is raised.
    ''' </summary>
    Public Overridable Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs) Implements ILoadData.setValues
        If dictionary.Contains(GetType(LoadTrain).ToString + "._a") = True Then
            Me.m_a = dictionary.Item(GetType(LoadTrain).ToString + "._a")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._l") = True Then
            Me.m_l = dictionary.Item(GetType(LoadTrain).ToString + "._l")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._q") = True Then
            Me.m_q = dictionary.Item(GetType(LoadTrain).ToString + "._q")
        End If
    End Sub

End Class

<Serializable>
<HitLoad(2, "Case2, Case3, Case4, Case5, Case6", "SWE, SWE HIT2")>
Public Class LoadTrainSWE
    Inherits LoadTrain

    ''' <summary>
    ''' After the base constructor, a becomes 0.2 m and q becomes 2 kN/m, while l stays at 1 m.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.m_a = MeasurementBase(Of SellaVia.Measurement.Linear, SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Linear)).Create(0.2, SellaVia.Measurement.Linear.m)
        Me.m_l = MeasurementBase(Of SellaVia.Measurement.Linear, SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Linear)).Create(1, SellaVia.Measurement.Linear.m)
        Me.m_q = MeasurementBase(Of SellaVia.Measurement.Lineload, SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Lineload)).Create(2, SellaVia.Measurement.Lineload.kN_m)
    End Sub
    ''' <summary>
    ''' Keys still use the full name of LoadTrain but end in "_SWE", so a LoadTrain and a
    ''' LoadTrainSWE can store values in the same dictionary without overwriting each other.
    ''' </summary>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs)
        If dictionary.Contains(GetType(LoadTrain).ToString + "._a_SWE") = True Then
            dictionary.Remove(GetType(LoadTrain).ToString + "._a_SWE")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._l_SWE") = True Then
            dictionary.Remove(GetType(LoadTrain).ToString + "._l_SWE")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._q_SWE") = True Then
            dictionary.Remove(GetType(LoadTrain).ToString + "._q_SWE")
        End If

        dictionary.Add(GetType(LoadTrain).ToString + "._a_SWE", Me.m_a)
        dictionary.Add(GetType(LoadTrain).ToString + "._l_SWE", Me.m_l)
        dictionary.Add(GetType(LoadTrain).ToString + "._q_SWE", Me.m_q)
    End Sub

    ''' <summary>
    ''' Mirrors getValues and reads only the "_SWE" keys, so entries written by a plain LoadTrain
    ''' are ignored here.
    ''' </summary>
    Public Overrides Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs)
        If dictionary.Contains(GetType(LoadTrain).ToString + "._a_SWE") = True Then
            Me.m_a = dictionary.Item(GetType(LoadTrain).ToString + "._a_SWE")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._l_SWE") = True Then
            Me.m_l = dictionary.Item(GetType(LoadTrain).ToString + "._l_SWE")
        End If

        If dictionary.Contains(GetType(LoadTrain).ToString + "._q_SWE") = True Then
            Me.m_q = dictionary.Item(GetType(LoadTrain).ToString + "._q_SWE")
        End If
    End Sub
End Class

#Region "Schneelast"
<Serializable>
<HitLoad(2, "Case2, Case3, Case4, Case5, Case6", "SWE, SWE HIT2, SWE EC2 HIT2, US HIT2")>
Public Class SnowLoad
    Implements SellaVia.Common.IModel
    Implements ILoadData

#Region "Schneelast je m2"
    ''' <summary>
    ''' As the default property, it returns 2 for the start value of 2 kN/m² when indexed with
    ''' Distributedload.kN_m2. As in LoadTrain, the event is raised only when the value in the given
    ''' unit changes.
    ''' </summary>
    Default Public Property s0(ByVal unit As MeasurementUnit(Of Distributedload)) As Double
        Get
            Return Me._s0.Value(unit)
        End Get
        Set(value As Double)
            If Not Me._s0.Value(unit) = value Then
                Me._s0.Value(unit) = value
                OnPropertyChanged("s0")
            End If
        End Set
    End Property
    Private _s0 As Distributedload
#End Region

    Public Sub New()
        Me._s0 = MeasurementBase(Of Distributedload, MeasurementUnit(Of Distributedload)).Create(2.0, Distributedload.kN_m2)

    End Sub
    ''' <summary>
    ''' Writes only s0, in kN/m² with up to five decimals. It passes "s0" as the first argument
    ''' where LoadTrain passes its own name, which matches SetXMLValues looking for an s0 child.
    ''' </summary>
    Public Function GetXMLValues() As String Implements ILoadData.GetXMLValues
        Return SellaVia.XML.ValueString("s0", Me._s0.Value(Distributedload.kN_m2).ToString("0.#####"))
    End Function

    ''' <summary>
    ''' Reads the value attribute of the s0 child of the given node and falls back to 2 kN/m² when
    ''' that attribute is absent; no PropertyChanged is raised.
    ''' </summary>
    Public Sub SetXMLValues(xmlNode As System.Xml.XmlNode) Implements ILoadData.SetXMLValues
        Me._s0.Value(Distributedload.kN_m2) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("s0"), "value", 2)
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IModel.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub

    ''' <summary>
    ''' Uses the same remove-then-add pattern as LoadTrain.getValues, with a single key built from
    ''' the full name of SnowLoad.
    ''' </summary>
    Public Overridable Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs) Implements ILoadData.getValues
        If dictionary.Contains(GetType(SnowLoad).ToString + "._s0") = True Then
            dictionary.Remove(GetType(SnowLoad).ToString + "._s0")
        End If
        dictionary.Add(GetType(SnowLoad).ToString + "._s0", Me._s0)
    End Sub

    ''' <summary>
    ''' Replaces the field only when the key exists, without raising PropertyChanged.
    ''' </summary>
    Public Overridable Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs) Implements ILoadData.setValues
        If dictionary.Contains(GetType(SnowLoad).ToString + "._s0") = True Then
            Me._s0 = dictionary.Item(GetType(SnowLoad).ToString + "._s0")
        End If
    End Sub

End Class
#End Region
