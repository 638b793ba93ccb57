' Holds load input for two load cases as serializable models that can be saved to XML, read back
' from XML, and copied into or out of a shared dictionary. LoadsMassVAndVasM keeps four extreme
' values, each paired with an associated value of the other quantity, stored as unit-aware
' measurements that callers read and write in a unit of their choice. Case5AreaLoadingSectioning
' keeps one partial-area-loading flag. Property setters raise PropertyChanged with a
' type-qualified name, while the XML and dictionary paths write fields directly. The HitLoad
' attribute on each class records its range, geometry cases and design codes.
Imports System.ComponentModel

Imports SellaVia
Imports SellaVia.Measurement
Imports SellaVia.Common
Imports SellaVia.UserInfo




''' <summary>
''' Max and min moment and max and min shear, each stored with an associated value of the other
''' quantity (assV_maxM goes with maxM, and so on). The attribute gives Range 1, the geometry cases
''' Case1_1 and Case1_2, and the design codes as one comma-separated string.
''' </summary>
<HitLoad(1, "Case1_1, Case1_2", "DIN 1045-1 HIT2, SIA 262 HIT2, CZ HIT2, CZ EC2 HIT2, BEL HIT2, BS HIT2, SWE HIT2, SWE EC2 HIT2, EC2 CZ HIT2, PL HIT2, NL HIT2, A HIT2, ETA HIT2, US HIT2")>
<Serializable()>
Public Class LoadsMassVAndVasM
    Implements ILoadData
    Implements IModel


    ''' <summary>
    ''' Moments are held as LineMoment and shears as Lineload. All start at zero in kNm/m and kN/m,
    ''' the same base units the XML methods use for saving and loading.
    ''' </summary>
    Private _maxM As LineMoment = MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).Create(0, LineMoment.kNm_m)
    Private _assV_maxM As Lineload = MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).Create(0, Lineload.kN_m)
    Private _minM As LineMoment = MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).Create(0, LineMoment.kNm_m)
    Private _assV_minM As Lineload = MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).Create(0, Lineload.kN_m)
    Private _maxV As Lineload = MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).Create(0, Lineload.kN_m)
    Private _assM_maxV As LineMoment = MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).Create(0, LineMoment.kNm_m)
    Private _minV As Lineload = MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).Create(0, Lineload.kN_m)
    Private _assM_minV As LineMoment = MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).Create(0, LineMoment.kNm_m)

    ''' <summary>
    ''' Raised only by the property setters; SetXMLValues and setValues change fields without
    ''' raising it.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Default indexed property, so instance(unit) reads maxM. The unit argument selects the unit
    ''' in which the Double is read or written through the measurement's own indexer.
    ''' </summary>
    Default Public Property maxM(unit As MeasurementUnit(Of LineMoment)) As Double
        Get
            Return _maxM(unit)
        End Get
        Set(value As Double)
            ' The comparison happens in the caller's unit. An equal value leaves the field
            ' untouched and raises no event, so writing back the same number does not fire
            ' PropertyChanged.
            If _maxM(unit) = value Then Exit Property
            _maxM(unit) = value
            OnPropertyChanged("maxM")
        End Set
    End Property
    ''' <summary>
    ''' Each of the other seven values follows the same pattern as maxM: indexed by unit, an early
    ''' exit when the value is unchanged, then a notification that carries the property name.
    ''' </summary>
    Public Property assV_maxM(unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _assV_maxM(unit)
        End Get
        Set(value As Double)
            If _assV_maxM(unit) = value Then Exit Property
            _assV_maxM(unit) = value
            OnPropertyChanged("assV_maxM")
        End Set
    End Property
    Public Property minM(unit As MeasurementUnit(Of LineMoment)) As Double
        Get
            Return _minM(unit)
        End Get
        Set(value As Double)
            If _minM(unit) = value Then Exit Property
            _minM(unit) = value
            OnPropertyChanged("minM")
        End Set
    End Property
    Public Property assV_minM(unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _assV_minM(unit)
        End Get
        Set(value As Double)
            If _assV_minM(unit) = value Then Exit Property
            _assV_minM(unit) = value
            OnPropertyChanged("assV_minM")
        End Set
    End Property
    ''' <summary>
    ''' The shear-first pairs mirror the moment-first pairs. Here the extreme is a Lineload and its
    ''' companion a LineMoment, so the type of the unit parameter flips.
    ''' </summary>
    Public Property maxV(unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _maxV(unit)
        End Get
        Set(value As Double)
            If _maxV(unit) = value Then Exit Property
            _maxV(unit) = value
            OnPropertyChanged("maxV")
        End Set
    End Property
    Public Property assM_maxV(unit As MeasurementUnit(Of LineMoment)) As Double
        Get
            Return _assM_maxV(unit)
        End Get
        Set(value As Double)
            If _assM_maxV(unit) = value Then Exit Property
            _assM_maxV(unit) = value
            OnPropertyChanged("assM_maxV")
        End Set
    End Property
    Public Property minV(unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _minV(unit)
        End Get
        Set(value As Double)
            If _minV(unit) = value Then Exit Property
            _minV(unit) = value
            OnPropertyChanged("minV")
        End Set
    End Property
    Public Property assM_minV(unit As MeasurementUnit(Of LineMoment)) As Double
        Get
            Return _assM_minV(unit)
        End Get
        Set(value As Double)
            If _assM_minV(unit) = value Then Exit Property
            _assM_minV(unit) = value
            OnPropertyChanged("assM_minV")
        End Set
    End Property


    Protected Sub OnPropertyChanged(ByVal info As String)
        ' Prefixes the runtime type name, so a change to maxM reports "LoadsMassVAndVasM.maxM". A
        ' derived class would report its own name here, while the dictionary keys below stay tied
        ' to this class.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs($"{Me.GetType().Name}.{info}"))
    End Sub

    Public Function GetXMLValues() As String Implements ILoadData.GetXMLValues
        ' Concatenates eight elements in a fixed order, each value taken in kNm/m or kN/m and
        ' formatted with a pattern read from the Formats section; line loads use the Stress key.
        ' With the fallback "0.#####", 12.3456789 becomes "12.34568" and 5 becomes "5", so at most
        ' five decimals survive a save.
        Return XML.ValueString("maxM", _maxM(LineMoment.kNm_m).ToString(GetIniValue("Formats", "LineMoment", "0.#####"))) &
               XML.ValueString("assV_maxM", _assV_maxM(Lineload.kN_m).ToString(GetIniValue("Formats", "Stress", "0.#####"))) &
               XML.ValueString("minM", _minM(LineMoment.kNm_m).ToString(GetIniValue("Formats", "LineMoment", "0.#####"))) &
               XML.ValueString("assV_minM", _assV_minM(Lineload.kN_m).ToString(GetIniValue("Formats", "Stress", "0.#####"))) &
               XML.ValueString("maxV", _maxV(Lineload.kN_m).ToString(GetIniValue("Formats", "Stress", "0.#####"))) &
               XML.ValueString("assM_maxV", _assM_maxV(LineMoment.kNm_m).ToString(GetIniValue("Formats", "LineMoment", "0.#####"))) &
               XML.ValueString("minV", _minV(Lineload.kN_m).ToString(GetIniValue("Formats", "Stress", "0.#####"))) &
               XML.ValueString("assM_minV", _assM_minV(LineMoment.kNm_m).ToString(GetIniValue("Formats", "LineMoment", "0.#####")))
    End Function

    Public Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements ILoadData.SetXMLValues
        ' Reads in the same base units the save used. It writes the fields directly, so no
        ' PropertyChanged is raised, and passes 0 as the default to XML.GetAttributes for each
        ' value.
        _maxM(LineMoment.kNm_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("maxM"), "value", 0)
        _assV_maxM(Lineload.kN_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("assV_maxM"), "value", 0)
        _minM(LineMoment.kNm_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("minM"), "value", 0)
        _assV_minM(Lineload.kN_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("assV_minM"), "value", 0)
        _maxV(Lineload.kN_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("maxV"), "value", 0)
        _assM_maxV(LineMoment.kNm_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("assM_maxV"), "value", 0)
        _minV(Lineload.kN_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("minV"), "value", 0)
        _assM_minV(LineMoment.kNm_m) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("assM_minV"), "value", 0)
    End Sub

    ''' <summary>
    ''' Publishes the eight measurement objects under keys made of this class's namespace-qualified
    ''' type name followed by the field name, such as "._maxM". Using GetType of the class rather
    ''' than of Me keeps the keys the same for derived types. args is not used.
    ''' </summary>
    Public Overridable Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs) Implements IMap.getValues
        ' Each key is removed before Add because IDictionary.Add rejects an existing key, so
        ' repeated calls replace earlier entries instead of failing.
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._maxM") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._maxM")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assV_maxM") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._assV_maxM")
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._maxM", _maxM)
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._assV_maxM", _assV_maxM)

        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._minM") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._minM")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assV_minM") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._assV_minM")
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._minM", _minM)
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._assV_minM", _assV_minM)

        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._maxV") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._maxV")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assM_maxV") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._assM_maxV")
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._maxV", _maxV)
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._assM_maxV", _assM_maxV)

        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._minV") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._minV")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assM_minV") Then dictionary.Remove(GetType(LoadsMassVAndVasM).ToString & "._assM_minV")
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._minV", _minV)
        dictionary.Add(GetType(LoadsMassVAndVasM).ToString & "._assM_minV", _assM_minV)
    End Sub

    ''' <summary>
    ''' Restores only the keys that are present and leaves other fields as they are. Each entry
    ''' replaces the whole field object and raises no PropertyChanged. The stored Object is
    ''' converted to the field's type on assignment, so an entry of another type fails at that
    ''' point.
    ''' </summary>
    Public Overridable Sub setValues(ByVal dictionary As IDictionary, args As PropertyChangedEventArgs) Implements IMap.setValues
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._maxM") Then _maxM = dictionary(GetType(LoadsMassVAndVasM).ToString & "._maxM")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assV_maxM") Then _assV_maxM = dictionary(GetType(LoadsMassVAndVasM).ToString & "._assV_maxM")

        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._minM") Then _minM = dictionary(GetType(LoadsMassVAndVasM).ToString & "._minM")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assV_minM") Then _assV_minM = dictionary(GetType(LoadsMassVAndVasM).ToString & "._assV_minM")

        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._maxV") Then _maxV = dictionary(GetType(LoadsMassVAndVasM).ToString & "._maxV")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assM_maxV") Then _assM_maxV = dictionary(GetType(LoadsMassVAndVasM).ToString & "._assM_maxV")

        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._minV") Then _minV = dictionary(GetType(LoadsMassVAndVasM).ToString & "._minV")
        If dictionary.Contains(GetType(LoadsMassVAndVasM).ToString & "._assM_minV") Then _assM_minV = dictionary(GetType(LoadsMassVAndVasM).ToString & "._assM_minV")
    End Sub
End Class

''' <summary>
''' One flag for load case Case5 under every design code ("All"), with Range 1.
''' </summary>
<HitLoad(1, "Case5", "All")>
<Serializable()>
Public Class Case5AreaLoadingSectioning
    Implements ILoadData
    Implements IModel

    Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Defaults to True, so both a new instance and an XML load that lacks this element end up with
    ''' partial area loading.
    ''' </summary>
    Protected m_isPartialAreaLoading As Boolean = True
    Public Property IsPartialAreaLoading As Boolean
        Get
            Return m_isPartialAreaLoading
        End Get
        Set(value As Boolean)
            If m_isPartialAreaLoading = value Then Exit Property
            m_isPartialAreaLoading = value
            OnPropertyChanged("IsPartialAreaLoading")
        End Set
    End Property

    
    ''' <summary>
    ''' Writes the flag with Boolean.ToString, which gives "True" or "False".
    ''' </summary>
    Public Function GetXMLValues() As String Implements ILoadData.GetXMLValues
        Dim strData As String = String.Empty
        strData &= XML.ValueString("IsPartialAreaLoading", IsPartialAreaLoading.ToString())
        Return strData
    End Function

    Public Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements ILoadData.SetXMLValues
        ' Reads the element only when it is present; otherwise the current value stays. The value
        ' goes through the property, so a change here does raise PropertyChanged. True is passed
        ' as the default.
        If xmlNode.SelectSingleNode("IsPartialAreaLoading") IsNot Nothing Then IsPartialAreaLoading = XML.GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("IsPartialAreaLoading"), "value", True)
    End Sub
    ''' <summary>
    ''' Reports names such as "Case5AreaLoadingSectioning.IsPartialAreaLoading".
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs($"{Me.GetType().Name}.{info}"))
    End Sub
    ''' <summary>
    ''' Stores the flag under the full type name followed by ".m_isPartialAreaLoading". Any earlier
    ''' entry is removed first so Add does not fail on a duplicate key.
    ''' </summary>
    Public Overridable Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs) Implements IMap.getValues
        If dictionary.Contains(GetType(Case5AreaLoadingSectioning).ToString & ".m_isPartialAreaLoading") Then dictionary.Remove(GetType(Case5AreaLoadingSectioning).ToString & ".m_isPartialAreaLoading")
        dictionary.Add(GetType(Case5AreaLoadingSectioning).ToString & ".m_isPartialAreaLoading", m_isPartialAreaLoading)
    End Sub
    Public Overridable Sub setValues(ByVal dictionary As IDictionary, args As PropertyChangedEventArgs) Implements IMap.setValues
        ' Assigns the field directly, so no event is raised; an absent key leaves the flag
        ' unchanged.
        If dictionary.Contains(GetType(Case5AreaLoadingSectioning).ToString & ".m_isPartialAreaLoading") Then m_isPartialAreaLoading = dictionary(GetType(Case5AreaLoadingSectioning).ToString & ".m_isPartialAreaLoading")
    End Sub
End Class
