' Holds slab and case geometry lengths as Linear measurements kept in millimetres, exposes them in
' whatever unit a caller asks for, and carries them to and from XML fragments and a shared
' IDictionary. A setter converts the incoming value to millimetres, stores it and raises
' PropertyChanged, named "<runtime type name>.<property>", only when the value has changed.
' getValues writes fresh measurement copies under type-qualified keys, and setValues puts the
' stored objects back into the fields, so the two work as a pair on the same dictionary.
' Case1Dot1SlabGeometrie chains to CaseSlabGeomerie for the cover values and appends its own
' Count.
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.XML
Imports System.Xml
Imports System.ComponentModel
Imports HIT.Contract

''' <summary>
''' MVVM ViewModel
''' </summary>
<Serializable> _
<HitGeometry(1, "All", "All")> Public Class hHitGeometry
    Implements IGeoData
    Implements IModel

    ''' <summary>
    ''' The three lengths start at 200, 200 and 0 mm, but SetXMLValues uses 180, 180 and 0 as its
    ''' defaults, so a new object and one loaded from XML without these nodes can differ.
    ''' </summary>
    Private mhHit As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(200, Linear.mm)
    Private mh As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(200, Linear.mm)
    Private mv As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(0, Linear.mm)

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Default Public Property hHIT(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mhHit.Value(unit)
        End Get
        Set(ByVal value As Double)
            ' The comparison is exact, in the caller's unit. The stored value is the input
            ' converted to mm and rounded to a whole millimetre: for example, 20.46 cm becomes
            ' 204.6 mm and is stored as 205 mm.
            If mhHit.Value(unit) <> value Then
                mhHit.Value(Linear.mm) = Math.Round(Linear.Convert(value, unit, Linear.mm), 0)
                OnPropertyChanged("hHit")
            End If
        End Set
    End Property
    Public Property h(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mh.Value(unit)
        End Get
        Set(ByVal value As Double)
            If mh.Value(unit) <> value Then
                ' Unlike hHIT, this setter leaves the rounding to SetRoundedValue on the
                ' measurement itself.
                mh.SetRoundedValue(value, unit)
                OnPropertyChanged("h")
            End If
        End Set
    End Property

    Public Property v(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return mv.Value(unit)
        End Get
        Set(ByVal value As Double)
            If mv.Value(unit) <> value Then
                mv.SetRoundedValue(value, unit)
                OnPropertyChanged("v")
            End If
        End Set
    End Property

    Public Function GetXMLValues() As String Implements IGeoData.GetXMLValues
        Dim xmlString As String = ""
        ' All values are written in millimetres, whatever unit a caller last used. hHIT keeps at
        ' most one decimal and the other two keep up to three. The field mh is written under the
        ' tag hSlab, which is the tag SetXMLValues reads it back from.
        xmlString &= ValueString("hHIT", mhHit.Value(Linear.mm).ToString("0.#"))
        xmlString &= ValueString("hSlab", mh.Value(Linear.mm).ToString("0.###"))
        xmlString &= ValueString("v", mv.Value(Linear.mm).ToString("0.###"))
        Return xmlString
    End Function
    Public Sub SetXMLValues(ByVal xmlNode As XmlNode) Implements IGeoData.SetXMLValues
        If xmlNode Is Nothing Then Exit Sub
        ' Values go straight into the fields in millimetres, without rounding and without raising
        ' PropertyChanged, so listeners are not told about a load. A Nothing node leaves the
        ' current values untouched.
        mhHit.Value(Linear.mm) = GetAttributes(xmlNode.SelectSingleNode("hHIT"), "value", 180.0)
        mh.Value(Linear.mm) = GetAttributes(xmlNode.SelectSingleNode("hSlab"), "value", 180.0)
        mv.Value(Linear.mm) = GetAttributes(xmlNode.SelectSingleNode("v"), "value", 0.0)
    End Sub

    Protected Sub OnPropertyChanged(ByVal info As String)
        ' The event name is prefixed with the runtime type's short name, for example
        ' "hHitGeometry.h", and listeners must match that full string.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Public Sub getValues(ByRef dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.getValues
        ' Keys are the full type name plus the field name. Any earlier entry is removed first
        ' because IDictionary.Add throws on a duplicate key.
        If dictionary.Contains(Me.GetType.ToString & ".mh") Then
            dictionary.Remove(Me.GetType.ToString & ".mh")
        End If
        If dictionary.Contains(Me.GetType.ToString & ".mv") Then
            dictionary.Remove(Me.GetType.ToString & ".mv")
        End If
        If dictionary.Contains(Me.GetType.ToString & ".mhHit") Then
            dictionary.Remove(Me.GetType.ToString & ".mhHit")
        End If
        ' Each entry is a new measurement built from the mm value, so later changes to the fields
        ' do not alter what was stored.
        dictionary.Add(Me.GetType.ToString & ".mh", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(mh.Value(Linear.mm), Linear.mm))
        dictionary.Add(Me.GetType.ToString & ".mv", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(mv.Value(Linear.mm), Linear.mm))
        dictionary.Add(Me.GetType.ToString & ".mhHit", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(mhHit.Value(Linear.mm), Linear.mm))
    End Sub

    Public Sub setValues(ByVal dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.setValues
        If dictionary.Contains(Me.GetType.ToString & ".mh") Then
            ' The dictionary's object itself becomes the field, with no copy and no
            ' PropertyChanged. A missing key leaves its field as it was.
            mh = dictionary.Item(Me.GetType.ToString & ".mh")
        End If
        If dictionary.Contains(Me.GetType.ToString & ".mv") Then
            mv = dictionary.Item(Me.GetType.ToString & ".mv")
        End If
        If dictionary.Contains(Me.GetType.ToString & ".mhHit") Then
            mhHit = dictionary.Item(Me.GetType.ToString & ".mhHit")
        End If
    End Sub
End Class


''' <summary>
''' MVVM ViewModel
''' </summary>
<Serializable> _
Public MustInherit Class CaseSlabGeomerie
    Implements IGeoData
    Implements IModel

    ''' <summary>
    ''' Both cover values default to 30 mm.
    ''' </summary>
    Private _nomC As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(30, Linear.mm)
    Private _nomCy As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(30, Linear.mm)

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Default Public Property nomC(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me._nomC.Value(unit)
        End Get
        Set(ByVal value As Double)
            ' A change is detected with a 0.0001 tolerance in the caller's unit, and the value is
            ' then stored as a whole number of millimetres: for example, 3.56 cm gives 35.6 mm,
            ' which is stored as 36 mm.
            If Math.Abs(Me._nomC.Value(unit) - value) > 0.0001 Then
                Me._nomC.Value(Linear.mm) = Math.Round(Linear.Convert(value, unit, Linear.mm), 0)
                Me.OnPropertyChanged("nomC")
            End If
        End Set
    End Property
    Public Property nomCy(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me._nomCy.Value(unit)
        End Get
        Set(ByVal value As Double)
            If Math.Abs(Me._nomCy.Value(unit) - value) > 0.0001 Then
                Me._nomCy.Value(Linear.mm) = Math.Round(Linear.Convert(value, unit, Linear.mm), 0)
                Me.OnPropertyChanged("nomCy")
            End If
        End Set
    End Property

    Public Overridable Function GetXMLValues() As String Implements IGeoData.GetXMLValues
        Dim xmlString As String = ""
        xmlString &= ValueString("nomC", _nomC.Value(Linear.mm).ToString("0.#"))
        xmlString &= ValueString("nomCy", _nomCy.Value(Linear.mm).ToString("0.#"))
        Return xmlString
    End Function
    Public Overridable Sub SetXMLValues(ByVal xmlNode As XmlNode) Implements IGeoData.SetXMLValues
        ' xmlNode must not be Nothing here, because SelectSingleNode is called on it directly.
        _nomC.Value(Linear.mm) = GetAttributes(xmlNode.SelectSingleNode("nomC"), "value", 30.0)
        ' nomCy is read after nomC and defaults to the nomC value just loaded, so a fragment
        ' without nomCy gets nomCy equal to nomC. Swapping these two lines would lose that.
        _nomCy.Value(Linear.mm) = GetAttributes(xmlNode.SelectSingleNode("nomCy"), "value", _nomC.Value(Linear.mm))
    End Sub

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Public Overridable Sub getValues(ByRef dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.getValues
        ' Keys are built from CaseSlabGeomerie rather than the runtime type, so every subclass
        ' stores these two values under the same keys.
        If dictionary.Contains(GetType(CaseSlabGeomerie).ToString & "._nomC") Then
            dictionary.Remove(GetType(CaseSlabGeomerie).ToString & "._nomC")
        End If
        dictionary.Add(GetType(CaseSlabGeomerie).ToString & "._nomC", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(Me._nomC.Value(Linear.mm), Linear.mm))
        If dictionary.Contains(GetType(CaseSlabGeomerie).ToString & "._nomCy") Then
            dictionary.Remove(GetType(CaseSlabGeomerie).ToString & "._nomCy")
        End If
        dictionary.Add(GetType(CaseSlabGeomerie).ToString & "._nomCy", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(Me._nomCy.Value(Linear.mm), Linear.mm))
    End Sub
    ''' <summary>
    ''' Overrides must call this base version for the cover values to be restored.
    ''' Case1Dot1SlabGeometrie does so before it reads its own key.
    ''' </summary>
    Public Overridable Sub setValues(ByVal dictionary As IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.setValues
        If dictionary.Contains(GetType(CaseSlabGeomerie).ToString & "._nomC") Then
            Me._nomC = dictionary.Item(GetType(CaseSlabGeomerie).ToString & "._nomC")
        End If
        If dictionary.Contains(GetType(CaseSlabGeomerie).ToString & "._nomCy") Then
            Me._nomCy = dictionary.Item(GetType(CaseSlabGeomerie).ToString & "._nomCy")
        End If
    End Sub
End Class


''' <summary>
''' MVVM ViewModel
''' </summary>
''' <remarks>Case 1.1</remarks>
<Serializable> _
<HitGeometry(2, "Case1_1", "All")> Public Class Case1Dot1SlabGeometrie
    Inherits CaseSlabGeomerie
    ''' <summary>
    ''' Count starts at 0 on a new object, but SetXMLValues defaults it to 1 when the Count node is
    ''' absent.
    ''' </summary>
    Private mCount As Integer = 0
    Public Property Count() As Integer
        Get
            Return mCount
        End Get
        Set(ByVal value As Integer)
            If mCount <> value Then
                mCount = value
                OnPropertyChanged("Count")
            End If
        End Set
    End Property


    Public Overrides Function GetXMLValues() As String
        ' The base fragment comes first, so the output order is nomC, nomCy, then Count.
        Return MyBase.GetXMLValues & ValueString("Count", mCount.ToString("0"))
    End Function

    Public Overrides Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        ' Base values are loaded first. Count is written to the field directly, so a load raises
        ' no Count change.
        Me.mCount = GetAttributes(xmlNode.SelectSingleNode("Count"), "value", 1)
    End Sub

    Public Overrides Sub getValues(ByRef dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.getValues(dictionary, args)
        ' The key prefix comes from MyBase.ToString rather than GetType(CaseSlabGeomerie), so it
        ' differs from the base keys. The value is stored as a boxed Integer.
        If dictionary.Contains(MyBase.ToString & ".mCount") Then
            dictionary.Remove(MyBase.ToString & ".mCount")
        End If
        dictionary.Add(MyBase.ToString & ".mCount", Me.mCount)
    End Sub

    Public Overrides Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        If dictionary.Contains(MyBase.ToString & ".mCount") Then
            ' CInt turns the stored object back into an Integer, and an entry that cannot be
            ' converted throws InvalidCastException.
            Me.mCount = CInt(dictionary.Item(MyBase.ToString & ".mCount"))
        End If
    End Sub
End Class
