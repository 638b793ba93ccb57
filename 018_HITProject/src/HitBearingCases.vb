' Defines bearing cases Case3 to Case6 and a spring-constant model. Each one writes itself to an
' XML string, reads itself back from an XmlNode, and copies its fields into and out of a shared
' IDictionary for storage. Case4 extends Case3 and Case5 extends Case4, so each override first
' calls its base and then appends or reads its own values, while Case6 builds directly on
' HitBearingBase. Property setters raise change notices only when a value differs, and Case3
' relays notices from the part list and height offset it owns. The XML and dictionary readers
' assign this file's own fields directly, without going through the setters.
Imports System.ComponentModel
Imports System.Text

Imports HIT.Contract
Imports FentaVan.Extensions

Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Services
Imports SellaVia.UserInfo
Imports SellaVia.XML

Imports SellaVia.Measurement
Imports Microsoft.VisualBasic.CompilerServices
Imports SellaVia

<Serializable()>
<HitBearingAttribute(2, "Case3", "All")>
Public Class HitBearingCase3 : Inherits HitBearingBase
#Region "Variablese"
    ''' <summary>
    ''' This list is never replaced, so the handler attached in the constructor stays attached and
    ''' SetXMLValues fills this same instance.
    ''' </summary>
    Private _YBearingParts As New BearingPartList
    ''' <summary>
    ''' Stored in millimetres and starts at 50 cm, that is 500 mm; SetXMLValues keeps the current
    ''' value when the XML has no BearingSideLength node.
    ''' </summary>
    Private m_bearingSideLength As Linear = SellaVia.Measurement.MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(50, Linear.cm)
    ''' <summary>
    ''' Starts as its own instance so the constructor can subscribe to it; the property setter may
    ''' later swap it, moving the subscription to the new object.
    ''' </summary>
    Private _HeightOffsetParallelToY As New HeightOffset
#End Region

#Region "Bearing Parts"
    Public ReadOnly Property YBearingParts As BearingPartList
        Get
            Return _YBearingParts
        End Get
    End Property

    ''' <summary>
    ''' Indexed by unit: the getter converts the stored length into the requested unit, so 500 mm
    ''' read with Linear.cm gives 50.
    ''' </summary>
    Property BearingSideLength(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return m_bearingSideLength(unit)
        End Get
        Set(ByVal value As Double)
            ' The comparison uses the caller's unit before rounding, so a value that rounds back
            ' to the stored millimetres still passes and raises a notice, e.g. 50.04 cm against a
            ' stored 500 mm.
            If value = Me.BearingSideLength(unit) Then Exit Property
            ' Converts to mm and rounds to whole millimetres with .NET's default to-even rounding:
            ' 12.34 cm becomes 123.4 mm and then 123, while 12.25 cm becomes 122.5 and then 122.
            m_bearingSideLength(Linear.mm) = System.Math.Round(SellaVia.Measurement.MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(value, unit, Linear.mm), 0)
            Me.OnPropertyChanged("BearingSideLength")
        End Set
    End Property

    Public Property HeightOffsetParallelToY As HeightOffset
        Get
            Return _HeightOffsetParallelToY
        End Get
        Set(value As HeightOffset)
            ' A new object replaces the old one's subscription, is forwarded and raises a change.
            If value Is _HeightOffsetParallelToY Then Exit Property
            If _HeightOffsetParallelToY IsNot Nothing Then RemoveHandler _HeightOffsetParallelToY.PropertyChanged, AddressOf HeightOffsetParallelToY_PropertyChanged
            _HeightOffsetParallelToY = value
            If _HeightOffsetParallelToY IsNot Nothing Then AddHandler _HeightOffsetParallelToY.PropertyChanged, AddressOf HeightOffsetParallelToY_PropertyChanged
            OnPropertyChanged("HeightOffsetParallelToY")
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Hooks both owned objects so that their notices reach this object's listeners; the part
    ''' list's notices pass through unchanged, while the height offset's get a prefix.
    ''' </summary>
    Sub New()
        AddHandler _YBearingParts.PropertyChanged, AddressOf HitBearingCase3_PropertyChanged
        AddHandler _HeightOffsetParallelToY.PropertyChanged, AddressOf HeightOffsetParallelToY_PropertyChanged
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' After the base XML, appends the part list wrapped in BearingParallelToY, the side length in
    ''' mm, and the height offset wrapped in HeightOffsetParallelToY; Case4 and Case5 append their
    ''' own values after these.
    ''' </summary>
    Public Overrides Function GetXMLValues() As String
        Dim returnValue As String = MyBase.GetXMLValues
        returnValue &= "<BearingParallelToY>"
        returnValue &= _YBearingParts.GetXMLValues
        returnValue &= "</BearingParallelToY>"
        returnValue &= ValueString("BearingSideLength", m_bearingSideLength(Linear.mm).ToString)


        returnValue &= "<HeightOffsetParallelToY>"
        returnValue &= _HeightOffsetParallelToY.GetXMLValues
        returnValue &= "</HeightOffsetParallelToY>"

        Return returnValue
    End Function

    ''' <summary>Reads back what GetXMLValues wrote.</summary>
    Public Overrides Sub SetXMLValues(xmlNode As System.Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        ' Each child is looked up by name, so element order does not matter; a missing part-list
        ' or offset element leaves the current object as it is.
        If xmlNode.SelectSingleNode("BearingParallelToY") IsNot Nothing Then _YBearingParts.SetXMLValues(xmlNode.SelectSingleNode("BearingParallelToY"))
        ' The stored mm value is passed as the default, so a missing node keeps the current
        ' length; the value read is stored without the setter's rounding and raises no notice.
        m_bearingSideLength(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("BearingSideLength"), "value", m_bearingSideLength(Linear.mm))
        If xmlNode.SelectSingleNode("HeightOffsetParallelToY") IsNot Nothing Then _HeightOffsetParallelToY.SetXMLValues(xmlNode.SelectSingleNode("HeightOffsetParallelToY"))
    End Sub

    Private Sub HitBearingCase3_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' Relays the part list's notice with its original sender and name.
        OnPropertyChanged(sender, e)
    End Sub

    Private Sub HeightOffsetParallelToY_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' Qualifies the inner name, so a Width change arrives as HeightOffsetParallelToY.Width and
        ' listeners can tell it apart from a property of this object with the same name.
        OnPropertyChanged(sender, New System.ComponentModel.PropertyChangedEventArgs(String.Format("{0}.{1}", "HeightOffsetParallelToY", e.PropertyName)))
    End Sub

    ''' <summary>
    ''' This function will return values in order to be saved in DB
    ''' </summary>
    ''' <param name="dictionary">by reference, to keep values passed during recursion</param>
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs)
        'if we need sub datas types which are Data or Saveable classes we keep it simple
        MyBase.getValues(dictionary, args)
        ' Every key carries the HitBearingBase type name, even in derived classes, so base and
        ' case entries share one key space; each entry is removed before Add because
        ' IDictionary.Add throws on an existing key, which can happen when the same dictionary
        ' passes through again.
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._YBearingParts") Then dictionary.Remove(GetType(HitBearingBase).ToString & "._YBearingParts")
        If dictionary.Contains(GetType(HitBearingBase).ToString & ".BearingSideLength") Then dictionary.Remove(GetType(HitBearingBase).ToString & ".BearingSideLength")

        ' The part list and the Linear side length go in as objects, not as converted numbers.
        dictionary.Add(GetType(HitBearingBase).ToString & "._YBearingParts", _YBearingParts)
        dictionary.Add(GetType(HitBearingBase).ToString & ".BearingSideLength", m_bearingSideLength)

        ' The height offset is flattened into two entries: its OffsetType as text and its Width as
        ' a millimetre number.
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._HeightOffsetParallelToY.OffsetType") Then dictionary.Remove(GetType(HitBearingBase).ToString & "._HeightOffsetParallelToY.OffsetType")
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._HeightOffsetParallelToY.Width") Then dictionary.Remove(GetType(HitBearingBase).ToString & "._HeightOffsetParallelToY.Width")

        dictionary.Add(GetType(HitBearingBase).ToString & "._HeightOffsetParallelToY.OffsetType", _HeightOffsetParallelToY.OffsetType.ToString)
        dictionary.Add(GetType(HitBearingBase).ToString & "._HeightOffsetParallelToY.Width", _HeightOffsetParallelToY.Width(Linear.mm))
    End Sub

#End Region
End Class

''' <summary>
''' Case4 adds a corner point-support flag on top of Case3; every override lets Case3 write or read
''' its entries first through MyBase.
''' </summary>
<Serializable()>
<HitBearingAttribute(3, "Case4", "All")>
Public Class HitBearingCase4 : Inherits HitBearingCase3

#Region "Variables"
    Private _CornerPointSupport As Boolean = False
#End Region

#Region "CONSTRUCTORS"
    Sub New()
        'nothing to do for the moment
    End Sub
#End Region

#Region "Properties"
    Property CornerPointSupport As Boolean
        Get
            Return _CornerPointSupport
        End Get
        Set(value As Boolean)
            ' Only a real change raises the CornerPointSupport notice.
            If Not _CornerPointSupport = value Then
                _CornerPointSupport = value
                Me.OnPropertyChanged("CornerPointSupport")
            End If
        End Set
    End Property
#End Region

#Region "Methods"


    Public Overrides Function GetXMLValues() As String
        Dim returnValue As String = MyBase.GetXMLValues
        returnValue &= ValueString("CornerPointSupport", _CornerPointSupport.ToString)
        Return returnValue
    End Function

    Public Overrides Sub SetXMLValues(xmlNode As System.Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        ' An absent node reads as False, which matches the field's initial value; the field is set
        ' directly, so no notice is raised.
        _CornerPointSupport = GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("CornerPointSupport"), "value", False)
    End Sub

    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs)
        'if we need sub datas types which are Data or Saveable classes we keep it simple
        MyBase.getValues(dictionary, args)
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._CornerPointSupport") Then dictionary.Remove(GetType(HitBearingBase).ToString & "._CornerPointSupport")
        dictionary.Add(GetType(HitBearingBase).ToString & "._CornerPointSupport", _CornerPointSupport)
    End Sub

    Public Overrides Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        ' Item returns Object, and the assignment converts it to Boolean at run time; a stored
        ' value that cannot convert throws.
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._CornerPointSupport") Then _CornerPointSupport = dictionary.Item(GetType(HitBearingBase).ToString & "._CornerPointSupport")
    End Sub

#End Region

End Class

''' <summary>
''' Case5 adds left and right point-support flags and an edge element length to Case4, and pins the
''' one-piece support to Fixed.
''' </summary>
<Serializable()>
<HitBearingAttribute(4, "Case5", "All")>
Public Class HitBearingCase5 : Inherits HitBearingCase4

#Region "Variablese"
    Private _LeftPointSupport As Boolean = False
    Private _RightPointSupport As Boolean = False
    ''' <summary>
    ''' Uses the same mm storage and whole-mm rounding as BearingSideLength, starting at 50 cm (500
    ''' mm).
    ''' </summary>
    Private m_edgeElementLength As Linear = SellaVia.Measurement.MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(50, Linear.cm)
#End Region

#Region "Properties"

    Property LeftPointSupport As Boolean
        Get
            Return _LeftPointSupport
        End Get
        Set(value As Boolean)
            If Not _LeftPointSupport = value Then
                _LeftPointSupport = value
                Me.OnPropertyChanged("LeftPointSupport")
            End If
        End Set
    End Property

    Property RightPointSupport As Boolean
        Get
            Return _RightPointSupport
        End Get
        Set(value As Boolean)
            If Not _RightPointSupport = value Then
                _RightPointSupport = value
                Me.OnPropertyChanged("RightPointSupport")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always reads as Fixed; the setter discards whatever is assigned and raises no notice, so
    ''' assigning it on a Case5 has no effect.
    ''' </summary>
    Public Overrides Property OnePieceSupport As SupportType
        Get
            Return SupportType.Fixed
        End Get
        Set(value As SupportType)
            'Set it as Fixed beam
        End Set
    End Property

    Public Property EdgeElementLength(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return m_edgeElementLength(unit)
        End Get
        Set(ByVal value As Double)
            If value = Me.EdgeElementLength(unit) Then Exit Property
            ' For example, 0.5 m converts to 500 mm, and 3.6 mm rounds to 4.
            m_edgeElementLength(Linear.mm) = System.Math.Round(SellaVia.Measurement.MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(value, unit, Linear.mm), 0)
            Me.OnPropertyChanged("EdgeElementLength")
        End Set
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Runs after the base constructors, so this False overrides whatever value they left in
    ''' _ShiftSupportAllowed.
    ''' </summary>
    Sub New()
        'nothing to do for the moment 
        _ShiftSupportAllowed = False
    End Sub
#End Region

#Region "Methods"


    Public Overrides Function GetXMLValues() As String
        Dim returnValue As String = MyBase.GetXMLValues
        ' Both flags and the length are appended after everything Case4 and Case3 wrote.
        returnValue &= ValueString("LeftPointSupport", _LeftPointSupport.ToString)
        returnValue &= ValueString("RightPointSupport", _RightPointSupport.ToString)
        returnValue &= ValueString("EdgeElementLength", m_edgeElementLength(Linear.mm).ToString)

        Return returnValue
    End Function
    Public Overrides Sub SetXMLValues(xmlNode As System.Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        ' Missing flag nodes read as False, the same as the initial field values.
        _LeftPointSupport = GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("LeftPointSupport"), "value", False)
        _RightPointSupport = GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("RightPointSupport"), "value", False)
        ' As with Case3's side length, the current value is the default and the number read is
        ' stored unrounded.
        m_edgeElementLength(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("EdgeElementLength"), "value", m_edgeElementLength(Linear.mm))
    End Sub
    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs)
        'if we need sub datas types which are Data or Saveable classes we keep it simple
        MyBase.getValues(dictionary, args)
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._LeftPointSupport") Then dictionary.Remove(GetType(HitBearingBase).ToString & "._LeftPointSupport")
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._RightPointSupport") Then dictionary.Remove(GetType(HitBearingBase).ToString & "._RightPointSupport")
        If dictionary.Contains(GetType(HitBearingBase).ToString & ".EdgeElementLength") Then dictionary.Remove(GetType(HitBearingBase).ToString & ".EdgeElementLength")

        dictionary.Add(GetType(HitBearingBase).ToString & "._LeftPointSupport", _LeftPointSupport)
        dictionary.Add(GetType(HitBearingBase).ToString & "._RightPointSupport", _RightPointSupport)
        ' Stored as the Linear value itself; setValues puts whatever it finds under this key back
        ' into the field.
        dictionary.Add(GetType(HitBearingBase).ToString & ".EdgeElementLength", m_edgeElementLength)
    End Sub
    Public Overrides Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._LeftPointSupport") Then _LeftPointSupport = dictionary.Item(GetType(HitBearingBase).ToString & "._LeftPointSupport")
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._RightPointSupport") Then _RightPointSupport = dictionary.Item(GetType(HitBearingBase).ToString & "._RightPointSupport")
        ' Replaces the whole Linear field with the stored entry instead of going through the
        ' unit-indexed setter, so no rounding or notice happens.
        If dictionary.Contains(GetType(HitBearingBase).ToString & ".EdgeElementLength") Then m_edgeElementLength = dictionary.Item(GetType(HitBearingBase).ToString & ".EdgeElementLength")
    End Sub
#End Region
End Class

''' <summary>
''' Case6 builds directly on HitBearingBase, so it carries none of Case3's parts, side length or
''' height offset, only a point-support flag.
''' </summary>
<Serializable()>
<HitBearingAttribute(5, "Case6", "All")>
Public Class HitBearingCase6 : Inherits HitBearingBase

#Region "Variables"
    ''' <summary>
    ''' Starts as True, and SetXMLValues also falls back to True, so a Case6 read from XML without
    ''' the node counts as point-supported.
    ''' </summary>
    Private _PointSupport As Boolean = True
#End Region

#Region "Properties"
    Property PointSupport As Boolean
        Get
            Return _PointSupport
        End Get
        Set(value As Boolean)
            If Not _PointSupport = value Then
                _PointSupport = value
                Me.OnPropertyChanged("PointSupport")
            End If
        End Set
    End Property
#End Region

#Region "Constructors"
    Sub New()
        'nothing to do for the moment 
    End Sub
#End Region

#Region "Methods"
    Public Overrides Function GetXMLValues() As String
        Dim returnValue As String = MyBase.GetXMLValues
        returnValue &= ValueString("PointSupport", _PointSupport.ToString)
        Return returnValue
    End Function

    Public Overrides Sub SetXMLValues(xmlNode As System.Xml.XmlNode)
        MyBase.SetXMLValues(xmlNode)
        _PointSupport = GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("PointSupport"), "value", True)
    End Sub


    Public Overrides Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs)
        'if we need sub datas types which are Data or Saveable classes we keep it simple
        MyBase.getValues(dictionary, args)
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._PointSupport") Then dictionary.Remove(GetType(HitBearingBase).ToString & "._PointSupport")
        dictionary.Add(GetType(HitBearingBase).ToString & "._PointSupport", _PointSupport)
    End Sub
    Public Overrides Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs)
        MyBase.setValues(dictionary, args)
        ' The flag is read with the same HitBearingBase-prefixed key that getValues wrote.
        If dictionary.Contains(GetType(HitBearingBase).ToString & "._PointSupport") Then _PointSupport = dictionary.Item(GetType(HitBearingBase).ToString & "._PointSupport")
    End Sub


#End Region
End Class

''' <summary>
''' Bearing datas which depends of what bearing case is selected
''' </summary>
''' <remarks></remarks>
<Serializable()>
<HitBearingAttribute(6, "Case2, Case3, Case4, Case5, Case6", "All")>
Public Class SpringConstant : Implements IDataXMLValues, IModel, IBearingData
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements IModel.PropertyChanged
    ''' <summary>The spring constants hold no bearing parts: one piece, no parts.</summary>
    ReadOnly Property Piece As BearingPieceType Implements IBearingData.Piece
        Get
            Return BearingPieceType.OnePiece
        End Get
    End Property
    ''' <summary>
    ''' Returns a new list on every call, so nothing added through this property is kept.
    ''' </summary>
    ReadOnly Property XBearingParts As BearingPartList Implements IBearingData.XBearingParts
        Get
            Return New BearingPartList
        End Get
    End Property

#Region "Variables"
    'Spring constant
    Private _DefaultValues As Boolean
    ''' <summary>
    ''' The current vertical stiffness, written to XML in kN/m/m.
    ''' </summary>
    Private _Cvz As SpringStiffness
    ''' <summary>
    ''' Assigned only in the constructor, so CvzDefault always reads the starting 250000 kN/m/m;
    ''' _CmDefault likewise keeps 10000 kNm/rad/m.
    ''' </summary>
    Private _CvzDefault As SpringStiffness
    Private _Cm As TorsionalStiffness
    Private _CmDefault As TorsionalStiffness
    ''' <summary>
    ''' Three sets of calculation values, for top, slab and bottom, which the XML nests under one
    ''' Calculation element.
    ''' </summary>
    Private _CalcValuesTop As SpringConstantCalculationValues
    Private _CalcValuesSlab As SpringConstantCalculationValues
    Private _CalcValuesBottom As SpringConstantCalculationValues
#End Region

#Region "Properties"
    ''' <summary>
    ''' Decides whether getValues stores Cvz and Cm: when True, only the flag and the calculation
    ''' values go into the dictionary.
    ''' </summary>
    Property DefaultValues As Boolean
        Get
            Return _DefaultValues
        End Get
        Set(value As Boolean)
            If Not _DefaultValues = value Then
                _DefaultValues = value
                Me.OnPropertyChanged("DefaultValues")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Indexed by unit: both the comparison and the write happen in the caller's unit, and the
    ''' notice reaches listeners as SpringConstant.Cvz through OnPropertyChanged.
    ''' </summary>
    Property Cvz(ByVal unit As MeasurementUnit(Of SpringStiffness)) As Double
        Get
            Return _Cvz(unit)
        End Get
        Set(ByVal value As Double)
            If Not _Cvz(unit) = value Then
                _Cvz(unit) = value
                Me.OnPropertyChanged("Cvz")
            End If
        End Set
    End Property
    ReadOnly Property CvzDefault(ByVal unit As MeasurementUnit(Of SpringStiffness)) As Double
        Get
            Return _CvzDefault(unit)
        End Get
    End Property

    ''' <summary>
    ''' Works the same way as Cvz, for the torsional stiffness in its own units.
    ''' </summary>
    Property Cm(ByVal unit As MeasurementUnit(Of TorsionalStiffness)) As Double
        Get
            Return _Cm(unit)
        End Get
        Set(ByVal value As Double)
            If Not _Cm(unit) = value Then
                _Cm(unit) = value
                Me.OnPropertyChanged("Cm")
            End If
        End Set
    End Property
    ReadOnly Property CmDefault(ByVal unit As MeasurementUnit(Of TorsionalStiffness)) As Double
        Get
            Return _CmDefault(unit)
        End Get
    End Property

    ReadOnly Property CalcValuesTop As SpringConstantCalculationValues
        Get
            Return _CalcValuesTop
        End Get
    End Property

    ReadOnly Property CalcValuesSlab As SpringConstantCalculationValues
        Get
            Return _CalcValuesSlab
        End Get
    End Property

    ReadOnly Property CalcValuesBottom As SpringConstantCalculationValues
        Get
            Return _CalcValuesBottom
        End Get
    End Property
#End Region

#Region "Constructors"
    ''' <summary>Starts with the values SetXMLValues falls back to.</summary>
    Sub New()
        _Cvz = SpringStiffness.Create(250000, SpringStiffness.kN_m_m)
        _CvzDefault = SpringStiffness.Create(250000, SpringStiffness.kN_m_m)
        _Cm = TorsionalStiffness.Create(10000, TorsionalStiffness.kNm_rad_m)
        _CmDefault = TorsionalStiffness.Create(10000, TorsionalStiffness.kNm_rad_m)
        _CalcValuesTop = New SpringConstantCalculationValues
        _CalcValuesSlab = New SpringConstantCalculationValues
        _CalcValuesBottom = New SpringConstantCalculationValues
    End Sub
#End Region

#Region "Methods"
    ''' <summary>Back to the default spring constants (001's "default values" choice).</summary>
    Public Sub SetDefaultValues()
        ' Goes through the setters, so a notice fires only for a value that differs; the
        ' DefaultValues flag is left unchanged.
        Cvz(SpringStiffness.kN_m_m) = CvzDefault(SpringStiffness.kN_m_m)
        Cm(TorsionalStiffness.kNm_rad_m) = CmDefault(TorsionalStiffness.kNm_rad_m)
    End Sub

    ''' <summary>A rigid support (001's "infinite" button): stiffnesses so large that the bearing does not yield.</summary>
    Public Sub SetRigidSupport()
        ' Sets 1.0E+9 in kN/m/m and in kNm/rad/m; a notice fires for each value that was not
        ' already at that number.
        Cvz(SpringStiffness.kN_m_m) = 1.0E+9
        Cm(TorsionalStiffness.kNm_rad_m) = 1.0E+9
    End Sub

    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim returnValue As String = String.Empty
        returnValue &= "<SpringConstant>"
        returnValue &= ValueString("DefaultValues", _DefaultValues.ToString)
        ' Written in fixed units with at most four decimals in the current culture's number
        ' format, so 250000.123456 becomes 250000.1235.
        returnValue &= ValueString("Cvz", _Cvz(SpringStiffness.kN_m_m).ToString("0.####"))
        returnValue &= ValueString("Cm", _Cm(TorsionalStiffness.kNm_rad_m).ToString("0.####"))

        ' SetXMLValues reads this Calculation block only after the spring values.
        returnValue &= "<Calculation>"
        returnValue &= "<Top>"
        returnValue &= _CalcValuesTop.GetXMLValues
        returnValue &= "</Top>"
        returnValue &= "<Slab>"
        returnValue &= _CalcValuesSlab.GetXMLValues
        returnValue &= "</Slab>"
        returnValue &= "<Bottom>"
        returnValue &= _CalcValuesBottom.GetXMLValues
        returnValue &= "</Bottom>"
        returnValue &= "</Calculation>"
        returnValue &= "</SpringConstant>"

        Return returnValue
    End Function

    Sub SetXMLValues(xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        'check first tag access
        xmlNode = xmlNode.SelectSingleNode("SpringConstant")
        If xmlNode Is Nothing Then Exit Sub
        ' The XML fallback for DefaultValues is True, while a new object starts with False; Cvz
        ' and Cm fall back to the constructor's numbers, and all three go straight into the fields
        ' without notices.
        _DefaultValues = GetAttributes(Of Boolean)(xmlNode.SelectSingleNode("DefaultValues"), "value", True)
        _Cvz(SpringStiffness.kN_m_m) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("Cvz"), "value", 250000)
        _Cm(TorsionalStiffness.kNm_rad_m) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("Cm"), "value", 10000)

        xmlNode = xmlNode.SelectSingleNode("Calculation")
        ' A missing Calculation element leaves all three calculation value sets as they were.
        If xmlNode Is Nothing Then Exit Sub
        _CalcValuesTop.SetXMLValues(xmlNode.SelectSingleNode("Top"))
        _CalcValuesSlab.SetXMLValues(xmlNode.SelectSingleNode("Slab"))
        _CalcValuesBottom.SetXMLValues(xmlNode.SelectSingleNode("Bottom"))


    End Sub

    Protected Sub OnPropertyChanged(ByVal info As String)
        ' Prefixes the name with the runtime type name, so Cvz becomes SpringConstant.Cvz, or the
        ' derived class's name in a subclass.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    ''' <summary>
    ''' This function will return values in order to be saved in DB
    ''' </summary>
    ''' <param name="dictionary">by reference, to keep values passed during recursion</param>
    Overridable Sub getValues(ByRef dictionary As IDictionary, args As PropertyChangedEventArgs) Implements IMap.getValues
        ' These keys use the SpringConstant type name, which keeps them apart from the
        ' HitBearingBase keys the cases use; each is removed first so that Add does not fail on a
        ' repeated pass.
        If dictionary.Contains(GetType(SpringConstant).ToString & "._DefaultValues") Then dictionary.Remove(GetType(SpringConstant).ToString & "._DefaultValues")

        If dictionary.Contains(GetType(SpringConstant).ToString & "._CalcValuesTop") Then dictionary.Remove(GetType(SpringConstant).ToString & "._CalcValuesTop")
        If dictionary.Contains(GetType(SpringConstant).ToString & "._CalcValuesSlab") Then dictionary.Remove(GetType(SpringConstant).ToString & "._CalcValuesSlab")
        If dictionary.Contains(GetType(SpringConstant).ToString & "._CalcValuesBottom") Then dictionary.Remove(GetType(SpringConstant).ToString & "._CalcValuesBottom")

        dictionary.Add(GetType(SpringConstant).ToString & "._DefaultValues", _DefaultValues)
        dictionary.Add(GetType(SpringConstant).ToString & "._CalcValuesTop", _CalcValuesTop)
        dictionary.Add(GetType(SpringConstant).ToString & "._CalcValuesSlab", _CalcValuesSlab)
        dictionary.Add(GetType(SpringConstant).ToString & "._CalcValuesBottom", _CalcValuesBottom)
        'add spring constant value in case of only are manually set by User
        If _DefaultValues = False Then
            ' When DefaultValues is True this block is skipped, so no Cvz or Cm entry is written,
            ' and any entry already left in the dictionary from an earlier pass stays.
            If dictionary.Contains(GetType(SpringConstant).ToString & "._Cvz") Then dictionary.Remove(GetType(SpringConstant).ToString & "._Cvz")
            If dictionary.Contains(GetType(SpringConstant).ToString & "._Cm") Then dictionary.Remove(GetType(SpringConstant).ToString & "._Cm")

            dictionary.Add(GetType(SpringConstant).ToString & "._Cvz", _Cvz)
            dictionary.Add(GetType(SpringConstant).ToString & "._Cm", _Cm)
        End If
    End Sub
    ''' <summary>
    ''' This function will take values from DB and rebuild Obj
    ''' </summary>
    ''' <param name="dictionary">if recursive, each sub DataObj or savable obj will be passed as dictionary and will request to take it values from it</param>
    Overridable Sub setValues(dictionary As IDictionary, args As PropertyChangedEventArgs) Implements IMap.setValues
        ' The flag is restored first because the Cvz and Cm reads below depend on it: a stored
        ' True skips them and keeps the current stiffnesses.
        If dictionary.Contains(GetType(SpringConstant).ToString & "._DefaultValues") Then _DefaultValues = dictionary.Item(GetType(SpringConstant).ToString & "._DefaultValues")
        ' Each calculation value set is replaced by the stored entry as a whole rather than filled
        ' field by field.
        If dictionary.Contains(GetType(SpringConstant).ToString & "._CalcValuesTop") Then _CalcValuesTop = dictionary.Item(GetType(SpringConstant).ToString & "._CalcValuesTop")
        If dictionary.Contains(GetType(SpringConstant).ToString & "._CalcValuesSlab") Then _CalcValuesSlab = dictionary.Item(GetType(SpringConstant).ToString & "._CalcValuesSlab")
        If dictionary.Contains(GetType(SpringConstant).ToString & "._CalcValuesBottom") Then _CalcValuesBottom = dictionary.Item(GetType(SpringConstant).ToString & "._CalcValuesBottom")
        If _DefaultValues = False Then
            If dictionary.Contains(GetType(SpringConstant).ToString & "._Cvz") Then _Cvz = dictionary.Item(GetType(SpringConstant).ToString & "._Cvz")
            If dictionary.Contains(GetType(SpringConstant).ToString & "._Cm") Then _Cm = dictionary.Item(GetType(SpringConstant).ToString & "._Cm")
        End If
    End Sub

#End Region 
End Class
