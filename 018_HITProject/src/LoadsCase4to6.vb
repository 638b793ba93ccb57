' Holds the load inputs for one slab storey: self-weight, live load, cover load, a balcony line
' load and line moment, two flags, and a list of extra line loads. Each measured value is stored
' as a unit-aware object and read or written in whatever unit the caller passes. Setters raise a
' type-qualified PropertyChanged only on real change. Values round-trip through XML in fixed base
' units and through a dictionary keyed by the type name. LoadsCase2To3 reuses all of this and only
' changes the default of gBalSurrounding.
Imports SellaVia
Imports SellaVia.Measurement
Imports SellaVia.Common
Imports HIT.Services
Imports System.ComponentModel

<Serializable>
<HitLoad(1, "Case4, Case5, Case6", "All")>
Public Class LoadsCase4To6
    Implements ILoadData

#Region "TragwirkungenLasten einzelner Geschosse"

    ''' <summary>
    ''' Raised by the setters with a name like "LoadsCase4To6.gSlab", and also re-raised unchanged
    ''' for changes inside ExtraLineLoadList.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements IModel.PropertyChanged

#Region "Properties"

    ''' <summary>
    ''' Starts at 5.0 kN/m2. The constructor's SetDefaultValues does not touch it, so this
    ''' initializer is its only default.
    ''' </summary>
    Private _gSlab As Distributedload = Distributedload.Create(5.0, Distributedload.kN_m2)
    ''' <summary>
    ''' Marked Default, so obj(unit) reads or writes the slab load. The unit only selects the
    ''' conversion: for the initial 5.0 kN/m2, obj(Distributedload.kN_m2) returns 5.0.
    ''' </summary>
    Default Public Property gSlab(ByVal unit As MeasurementUnit(Of Measurement.Distributedload)) As Double
        Get
            Return _gSlab.Value(unit)
        End Get
        Set(ByVal value As Double)
            ' The comparison is made in the caller's unit, so an equal value written in another
            ' unit raises no event.
            If _gSlab.Value(unit) <> value Then
                _gSlab.Value(unit) = value
                OnPropertyChanged("gSlab")
            End If
        End Set
    End Property
    Private _gSlabAuto As Boolean = True
    ''' <summary>
    ''' Flag ob Automatisch oder Manuell
    ''' true => Automatisch
    ''' false => Manuell
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property gSlabAuto As Boolean
        Get
            Return _gSlabAuto
        End Get
        Set(ByVal value As Boolean)
            If _gSlabAuto <> value Then
                _gSlabAuto = value
                OnPropertyChanged("gSlabAuto")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The initial 4.0 kN/m2 is kept only when the design-code service yields no settings;
    ''' otherwise SetDefaultValues replaces it.
    ''' </summary>
    Private _p As Distributedload = Distributedload.Create(4.0, Distributedload.kN_m2)
    Public Property p(ByVal unit As MeasurementUnit(Of Measurement.Distributedload)) As Double
        Get
            Return _p.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _p.Value(unit) <> value Then
                _p.Value(unit) = value
                OnPropertyChanged("p")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The same rule applies here: 1.5 kN/m is replaced by GkBalDefaultValue when settings are
    ''' available.
    ''' </summary>
    Private _gBal As Lineload = Lineload.Create(1.5, Lineload.kN_m)
    Public Property gBal(ByVal unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _gBal.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _gBal.Value(unit) <> value Then
                _gBal.Value(unit) = value
                OnPropertyChanged("gBal")
            End If
        End Set
    End Property

    Private _gBalSurrounding As Boolean = False
    Public Property gBalSurrounding As Boolean
        Get
            Return _gBalSurrounding
        End Get
        Set(ByVal value As Boolean)
            If _gBalSurrounding <> value Then
                _gBalSurrounding = value
                OnPropertyChanged("gBalSurrounding")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at zero; GetXMLValues still writes it, as "0".
    ''' </summary>
    Private _mR As LineMoment = LineMoment.Create(0.0, LineMoment.kNm_m)
    Public Property mR(ByVal unit As MeasurementUnit(Of LineMoment)) As Double
        Get
            Return _mR.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _mR.Value(unit) <> value Then
                _mR.Value(unit) = value
                OnPropertyChanged("mR")
            End If
        End Set
    End Property
    Private _gCover As Distributedload = Distributedload.Create(1.5, Distributedload.kN_m2)
    Public Property gCover(ByVal unit As MeasurementUnit(Of Distributedload)) As Double
        Get
            Return _gCover.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _gCover.Value(unit) <> value Then
                _gCover.Value(unit) = value
                OnPropertyChanged("gCover")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Created once and never replaced. setValues appends into it rather than swapping the
    ''' instance, so the handler attached in the constructor stays valid.
    ''' </summary>
    Private _ExtraLineLoadList As New ExtraLineLoadList
    Public ReadOnly Property ExtraLineLoadList As ExtraLineLoadList
        Get
            Return _ExtraLineLoadList
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        ' The handler is attached before defaults are applied, so list changes are forwarded as
        ' soon as the object exists.
        AddHandler _ExtraLineLoadList.PropertyChanged, AddressOf ExtraLineLoadList_PropertyChanged
        SetDefaultValues()
    End Sub
#End Region

#Region "Methods"

    Public Overridable Function GetXMLValues() As String Implements ILoadData.GetXMLValues

        ' Every measurement is written in fixed units (kN/m2, kN/m, kNm/m) with up to five
        ' decimals. For example, 1.123456 is written as "1.12346". gSlab also carries its auto
        ' flag as a second attribute.
        Dim xmlValues As String = XML.ValueString("gSlab", New String() {"auto", gSlabAuto.ToString, "value", _gSlab.Value(Distributedload.kN_m2).ToString("0.#####")}) & XML.ValueString("p", _p.Value(Distributedload.kN_m2).ToString("0.#####")) & XML.ValueString("gBal", _gBal.Value(Lineload.kN_m).ToString("0.#####")) & XML.ValueString("mR", _mR.Value(LineMoment.kNm_m).ToString("0.#####")) & XML.ValueString("gCover", _gCover.Value(Distributedload.kN_m2).ToString("0.#####")) & XML.ValueString("gBalSurrounding", _gBalSurrounding.ToString)
        ' The list's own XML is appended after the scalar values.
        xmlValues &= _ExtraLineLoadList.GetXMLValues

        Return xmlValues

    End Function

    Public Overridable Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements ILoadData.SetXMLValues

        ' Fields are assigned directly, bypassing the setters, so loading raises no
        ' PropertyChanged. A missing node or attribute gives 0.0 for the measurements.
        _gSlab.Value(Distributedload.kN_m2) = XML.GetAttributes(xmlNode.SelectSingleNode("gSlab"), "value", 0.0)
        ' A missing auto attribute means automatic (True), matching the field initializer.
        _gSlabAuto = XML.GetAttributes(xmlNode.SelectSingleNode("gSlab"), "auto", True)

        _p.Value(Distributedload.kN_m2) = XML.GetAttributes(xmlNode.SelectSingleNode("p"), "value", 0.0)
        _gBal.Value(Lineload.kN_m) = XML.GetAttributes(xmlNode.SelectSingleNode("gBal"), "value", 0.0)
        _mR.Value(LineMoment.kNm_m) = XML.GetAttributes(xmlNode.SelectSingleNode("mR"), "value", 0.0)
        _gCover.Value(Distributedload.kN_m2) = XML.GetAttributes(xmlNode.SelectSingleNode("gCover"), "value", 0.0)
        ' A missing node means False here; LoadsCase2To3 re-reads it with True as the default.
        _gBalSurrounding = XML.GetAttributes(xmlNode.SelectSingleNode("gBalSurrounding"), "value", False)

        _ExtraLineLoadList.SetXMLValues(xmlNode)
    End Sub

    Protected Sub OnPropertyChanged(ByVal info As String)
        ' Uses the runtime type name, so a LoadsCase2To3 instance reports
        ' "LoadsCase2To3.gBalSurrounding".
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    ''' <summary>
    ''' Passes the original sender and arguments through untouched, so listeners see which list item
    ''' changed.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Private Sub ExtraLineLoadList_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Keys are built from GetType(LoadsCase4To6), not Me.GetType, so the subclass writes and reads
    ''' the same keys. Each existing key is removed first because IDictionary.Add throws on a
    ''' duplicate key.
    ''' </summary>
    Public Overridable Sub getValues(ByRef dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.getValues
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gSlab") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._gSlab")
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gSlabAuto") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._gSlabAuto")
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._p") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._p")
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gBal") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._gBal")
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._mR") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._mR")
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gCover") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._gCover")
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._ExtraLineLoadList") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._ExtraLineLoadList")
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gBalSurrounding") Then dictionary.Remove(GetType(LoadsCase4To6).ToString & "._gBalSurrounding")

        dictionary.Add(GetType(LoadsCase4To6).ToString & "._gBalSurrounding", _gBalSurrounding)
        ' The measurement objects and the list are stored by reference, while the two Boolean
        ' flags are stored as values.
        dictionary.Add(GetType(LoadsCase4To6).ToString & "._gSlab", Me._gSlab)
        dictionary.Add(GetType(LoadsCase4To6).ToString & "._gSlabAuto", Me._gSlabAuto)  'Zuweisung Primitive data type
        dictionary.Add(GetType(LoadsCase4To6).ToString & "._p", Me._p)
        dictionary.Add(GetType(LoadsCase4To6).ToString & "._gBal", Me._gBal)
        dictionary.Add(GetType(LoadsCase4To6).ToString & "._mR", Me._mR)
        dictionary.Add(GetType(LoadsCase4To6).ToString & "._gCover", Me._gCover)
        dictionary.Add(GetType(LoadsCase4To6).ToString & "._ExtraLineLoadList", Me._ExtraLineLoadList)
    End Sub

    ''' <summary>
    ''' Only keys that are present are applied; absent keys leave the current field as it is.
    ''' Assignments go straight to the fields, so no PropertyChanged is raised.
    ''' </summary>
    Public Overridable Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.setValues
        ' This replaces the field with the dictionary's object instead of copying its value, so
        ' later unit writes affect that shared object.
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gSlab") Then Me._gSlab = CType(dictionary(GetType(LoadsCase4To6).ToString & "._gSlab"), Distributedload)
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gSlabAuto") Then Me._gSlabAuto = CBool(dictionary(GetType(LoadsCase4To6).ToString & "._gSlabAuto"))
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._p") Then Me._p = CType(dictionary(GetType(LoadsCase4To6).ToString & "._p"), Distributedload)
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gBal") Then Me._gBal = CType(dictionary(GetType(LoadsCase4To6).ToString & "._gBal"), Lineload)
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._mR") Then Me._mR = CType(dictionary(GetType(LoadsCase4To6).ToString & "._mR"), LineMoment)
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gCover") Then Me._gCover = CType(dictionary(GetType(LoadsCase4To6).ToString & "._gCover"), Distributedload)
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._gBalSurrounding") Then Me._gBalSurrounding = CBool(dictionary(GetType(LoadsCase4To6).ToString & "._gBalSurrounding"))
        ' Items are appended to the existing list rather than replacing it, and the source list is
        ' emptied afterwards. Entries already in this list remain.
        If dictionary.Contains(GetType(LoadsCase4To6).ToString & "._ExtraLineLoadList") Then
            Dim extraLines = CType(dictionary(GetType(LoadsCase4To6).ToString & "._ExtraLineLoadList"), ExtraLineLoadList)
            For i As Integer = 0 To extraLines.Count - 1
                Me._ExtraLineLoadList.Add(extraLines.Item(i))
            Next
            extraLines.Clear()
        End If
    End Sub
    <Obsolete("Funktion greift auf ApplicationServices.GetInstance zu. Es ist nicht gewährleistet, dass GetInstance die richtige Instanz für den Methodenaufruf zurückliefert")>
    Protected Sub SetDefaultValues()
        ' The design code comes from the static service locator and is cast to DesignCode. Only p
        ' and gBal take code-specific defaults, and only when the code is not Nothing.
        Dim settings As DesignCode = DirectCast(StaticServiceLocator.GetService(Of IDesignCodeService)().Code, DesignCode)
        If settings IsNot Nothing Then
            ' The first entry of the code's live-load defaults is used.
            _p.Value(Distributedload.kN_m2) = settings.SlabLiveLoadDefaultValues(0)
            _gBal.Value(Lineload.kN_m) = settings.GkBalDefaultValue
        End If
    End Sub

#End Region

#End Region

End Class


<Serializable>
<HitLoad(1, "Case2, Case3", "All")>
Public Class LoadsCase2To3
    Inherits LoadsCase4To6
    ''' <summary>
    ''' The base constructor runs first, so defaults and the list handler are in place. The flag is
    ''' then set through the property, which raises PropertyChanged.
    ''' </summary>
    Public Sub New()
        MyBase.New
        gBalSurrounding = True
    End Sub
    ''' <summary>
    ''' The base load reads a missing gBalSurrounding node as False. Re-reading it here with a True
    ''' default keeps this subclass's constructor default. Because this goes through the property,
    ''' it raises an event when the value changes.
    ''' </summary>
    Public Overrides Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        gBalSurrounding = XML.GetAttributes(xmlNode.SelectSingleNode("gBalSurrounding"), "value", True)
    End Sub

End Class
