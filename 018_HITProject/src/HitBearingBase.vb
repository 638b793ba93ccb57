' Provides the common state of a bearing case: piece type, one-piece support, the bearing parts
' along x, notch start and end lengths, and a height offset along x. It also round-trips these
' values through XML and through an IDictionary. Events from the parts list are relayed unchanged,
' and events from the height offset are relayed with a "HeightOffsetParallelToX." prefix. One
' subscription on the bearing therefore sees part edits, offset edits and most edits to its own
' properties. getValues and setValues snapshot and restore a subset of fields under keys built
' from this base type's name. The four case classes fix OnePieceSupport to Fixed and turn support
' shifting off.
Imports HIT.Contract
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Data
<Serializable()>
Public MustInherit Class HitBearingBase
    Implements IModel
    Implements IDataXMLValues
    Implements IBearingData

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region "Properties"

#Region "General Properties"
    Private _Piece As BearingPieceType = BearingPieceType.OnePiece
    Public Property Piece() As BearingPieceType Implements IBearingData.Piece
        Get
            Return _Piece
        End Get
        Set(value As BearingPieceType)
            If _Piece = value Then Exit Property
            _Piece = value
            OnPropertyChanged("Piece")
        End Set
    End Property

    ''' <summary>
    ''' Backed by a protected field so that subclass constructors can change the default without the
    ''' setter. Setting it raises no PropertyChanged.
    ''' </summary>
    Public Property ShiftSupportAllowed() As Boolean
        Get
            Return _ShiftSupportAllowed
        End Get
        Set(ByVal value As Boolean)
            _ShiftSupportAllowed = value
        End Set
    End Property
    ''' <summary>
    ''' True unless a subclass constructor clears it. The case classes below set it to False after
    ''' the base constructor has run.
    ''' </summary>
    Protected _ShiftSupportAllowed As Boolean = True

    Private _HeightOffsetParallelToX As New HeightOffset

    ''' <summary>
    ''' The constructor subscribes to the instance that exists at construction. An instance
    ''' assigned here replaces that subscription and is forwarded.
    ''' </summary>
    Public Property HeightOffsetParallelToX() As HeightOffset
        Get
            Return _HeightOffsetParallelToX
        End Get
        Set(ByVal value As HeightOffset)
            ' Assigning the same instance is ignored. Otherwise the old instance is unsubscribed
            ' before the swap so it stops raising events here. GetXMLValues and getValues read
            ' from this field, so they need it set.
            If value Is _HeightOffsetParallelToX Then Exit Property
            If _HeightOffsetParallelToX IsNot Nothing Then RemoveHandler _HeightOffsetParallelToX.PropertyChanged, AddressOf HeightOffsetParallelToX_PropertyChanged
            _HeightOffsetParallelToX = value
            If _HeightOffsetParallelToX IsNot Nothing Then AddHandler _HeightOffsetParallelToX.PropertyChanged, AddressOf HeightOffsetParallelToX_PropertyChanged
            OnPropertyChanged("HeightOffsetParallelToX")
        End Set
    End Property

    Private _OnePieceSupport As SupportType = SupportType.Hinged
    ''' <summary>
    ''' The case classes override this with a fixed value, but the XML and dictionary code still
    ''' read and write the backing field.
    ''' </summary>
    Public Overridable Property OnePieceSupport() As SupportType
        Get
            Return _OnePieceSupport
        End Get
        Set(value As SupportType)
            If _OnePieceSupport = value Then Exit Property
            _OnePieceSupport = value
            OnPropertyChanged("OnePieceSupport")
        End Set
    End Property

    ''' <summary>
    ''' Created once and never replaced, so the constructor's subscription to it lasts for the
    ''' object's lifetime.
    ''' </summary>
    Private _XBearingParts As New BearingPartList
    Public ReadOnly Property XBearingParts() As BearingPartList Implements IBearingData.XBearingParts
        Get
            Return _XBearingParts
        End Get
    End Property
    Private m_notchStart As Linear = Linear.Create()
    ''' <summary>
    ''' Marked Default, so bearing(Linear.mm) is shorthand for NotchStart(Linear.mm).
    ''' </summary>
    Default Public Property NotchStart(unit As SellaVia.Measurement.MeasurementUnit(Of Linear)) As Double
        Get
            Return Me.m_notchStart.Value(unit)
        End Get
        Set(value As Double)
            If value = m_notchStart.Value(unit) Then Exit Property
            m_notchStart.Value(unit) = value
            OnPropertyChanged("NotchStart")
        End Set
    End Property

    Private m_notchEnd As Linear = Linear.Create()

    Public Property NotchEnd(unit As SellaVia.Measurement.MeasurementUnit(Of Linear)) As Double
        Get
            Return m_notchEnd.Value(unit)
        End Get
        Set(value As Double)
            If value = m_notchEnd.Value(unit) Then Exit Property
            m_notchEnd.Value(unit) = value
            OnPropertyChanged("NotchEnd")
        End Set
    End Property

#End Region

#End Region

    Public Sub New()
        ' Field initializers run before this body, so both objects already exist here. Subclass
        ' constructors run after it.
        AddHandler _XBearingParts.PropertyChanged, AddressOf HitBearingBase_PropertyChanged
        AddHandler _HeightOffsetParallelToX.PropertyChanged, AddressOf HeightOffsetParallelToX_PropertyChanged
    End Sub

#Region "Overrides"
    ''' <summary>
    ''' SetXMLValues reads these back as Piece, OnePieceSupport, NotchStart and NotchEnd child
    ''' elements with a value attribute. Notch values use the default ToString, not the one-decimal
    ''' format BearingPart uses. The _OnePieceSupport field is written rather than the property, so
    ''' a case class stores the field value, not the Fixed it reports.
    ''' </summary>
    Public Overridable Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Return String.Empty &
            XML.ValueString("Piece", Me._Piece.ToString) &
            XML.ValueString("OnePieceSupport", Me._OnePieceSupport.ToString) &
            XML.ValueString("NotchStart", m_notchStart.Value(Linear.mm).ToString) &
            XML.ValueString("NotchEnd", m_notchEnd.Value(Linear.mm).ToString) &
            "<BearingParallelToX>" &
            _XBearingParts.GetXMLValues &
            "</BearingParallelToX>" &
            "<HeightOffsetParallelToX>" &
            _HeightOffsetParallelToX.GetXMLValues &
            "</HeightOffsetParallelToX>"
    End Function

    ''' <summary>
    ''' Reads what GetXMLValues wrote. Missing values keep the current ones.
    ''' </summary>
    Public Overridable Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        ' Fields are assigned directly here, so loading raises no PropertyChanged for these
        ' values.
        Me._Piece = XML.ParseEnum(Of BearingPieceType)(xmlNode.SelectSingleNode("Piece"), "value", Me._Piece)
        Me._OnePieceSupport = XML.ParseEnum(Of SupportType)(xmlNode.SelectSingleNode("OnePieceSupport"), "value", Me._OnePieceSupport)
        m_notchStart.Value(Linear.mm) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("NotchStart"), "value", m_notchStart.Value(Linear.mm))
        m_notchEnd.Value(Linear.mm) = XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("NotchEnd"), "value", m_notchEnd.Value(Linear.mm))
        ' BearingPartList.SetXMLValues appends, so loading into a bearing that already has parts
        ' adds to them rather than replacing them.
        If xmlNode.SelectSingleNode("BearingParallelToX") IsNot Nothing Then _XBearingParts.SetXMLValues(xmlNode.SelectSingleNode("BearingParallelToX"))
        If xmlNode.SelectSingleNode("HeightOffsetParallelToX") IsNot Nothing Then _HeightOffsetParallelToX.SetXMLValues(xmlNode.SelectSingleNode("HeightOffsetParallelToX"))
    End Sub


#End Region

#Region "Events"
    Protected Sub OnPropertyChanged(ByVal info As String)
        ' Uses the runtime type name, so a Piece change on a HitBearingCase2 is reported as
        ' "HitBearingCase2.Piece".
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs($"{Me.GetType.Name}.{info}"))
    End Sub
    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

#End Region

    Private Sub HitBearingBase_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub
    Private Sub HeightOffsetParallelToX_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' Keeps the HeightOffset as sender but prefixes its property name, so a name N becomes
        ' "HeightOffsetParallelToX.N".
        OnPropertyChanged(sender, New System.ComponentModel.PropertyChangedEventArgs($"HeightOffsetParallelToX.{e.PropertyName}"))
    End Sub

    ''' <summary>
    ''' Each key is removed before Add because IDictionary.Add throws ArgumentException for an
    ''' existing key. Keys use GetType(HitBearingBase) rather than the runtime type, so every
    ''' subclass writes the same key names.
    ''' </summary>
    Public Overridable Sub getValues(ByRef dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.getValues

        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._Piece") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}._Piece")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._OnePieceSupport") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}._OnePieceSupport")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._XBearingParts") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}._XBearingParts")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}.m_notchStart") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}.m_notchStart")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}.m_notchEnd") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}.m_notchEnd")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX")

        dictionary.Add($"{GetType(HitBearingBase).ToString}._Piece", Me._Piece)
        dictionary.Add($"{GetType(HitBearingBase).ToString}._OnePieceSupport", Me._OnePieceSupport)
        dictionary.Add($"{GetType(HitBearingBase).ToString}._XBearingParts", Me._XBearingParts)
        dictionary.Add($"{GetType(HitBearingBase).ToString}.m_notchStart", Me.m_notchStart)
        dictionary.Add($"{GetType(HitBearingBase).ToString}.m_notchEnd", Me.m_notchEnd)

        ' The height offset is flattened into two entries: its offset type as a name string, and
        ' its width as a Double in mm read through its unit-indexed property.
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX.OffsetType") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX.OffsetType")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX.Width") Then dictionary.Remove($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX.Width")
        dictionary.Add($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX.OffsetType", _HeightOffsetParallelToX.OffsetType.ToString)
        dictionary.Add($"{GetType(HitBearingBase).ToString}._HeightOffsetParallelToX.Width", _HeightOffsetParallelToX(Linear.mm))


    End Sub


    ''' <summary>
    ''' Takes back the values getValues stored. Missing keys leave the current value in place.
    ''' </summary>
    Public Overridable Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.setValues
        ' Only piece, one-piece support and the two notches are restored, assigned straight to
        ' fields with no PropertyChanged. The parts list and height-offset keys written by
        ' getValues are not read here.
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._Piece") Then _Piece = dictionary.Item($"{GetType(HitBearingBase).ToString}._Piece")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}._OnePieceSupport") Then _OnePieceSupport = dictionary.Item($"{GetType(HitBearingBase).ToString}._OnePieceSupport")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}.m_notchStart") Then m_notchStart = dictionary.Item($"{GetType(HitBearingBase).ToString}.m_notchStart")
        If dictionary.Contains($"{GetType(HitBearingBase).ToString}.m_notchEnd") Then m_notchEnd = dictionary.Item($"{GetType(HitBearingBase).ToString}.m_notchEnd")
    End Sub

End Class

<Serializable()>
<HitBearingAttribute(1, "Case1_1", "All")>
Public Class HitBearingCase1_1
    Inherits HitBearingBase

    ''' <summary>
    ''' Always reports Fixed and discards assignments, while the base field keeps whatever
    ''' SetXMLValues or setValues put there.
    ''' </summary>
    Public Overrides Property OnePieceSupport() As SupportType
        Get
            Return SupportType.Fixed
        End Get
        Set(value As SupportType)
        End Set
    End Property

    ''' <summary>
    ''' Runs after the base constructor, so the event wiring is already in place when support
    ''' shifting is turned off.
    ''' </summary>
    Public Sub New()
        _ShiftSupportAllowed = False
    End Sub


End Class

<Serializable()>
<HitBearingAttribute(1, "Case1_2", "All")>
Public Class HitBearingCase1_2
    Inherits HitBearingBase

    ''' <summary>
    ''' Same fixed support as Case1_1: the getter ignores the base field and the setter discards the
    ''' value.
    ''' </summary>
    Public Overrides Property OnePieceSupport() As SupportType
        Get
            Return SupportType.Fixed
        End Get
        Set(value As SupportType)
        End Set
    End Property

    ''' <summary>
    ''' Sets the protected field directly, bypassing the public setter.
    ''' </summary>
    Public Sub New()
        _ShiftSupportAllowed = False
    End Sub


End Class

<Serializable()>
<HitBearingAttribute(1, "Case1_3", "All")>
Public Class HitBearingCase1_3
    Inherits HitBearingBase

    Public Overrides Property OnePieceSupport() As SupportType
        Get
            Return SupportType.Fixed
        End Get
        Set(value As SupportType)
        End Set
    End Property

    ''' <summary>
    ''' Support shifting is disabled for this case as well, set after the base constructor has wired
    ''' its events.
    ''' </summary>
    Public Sub New()
        _ShiftSupportAllowed = False
    End Sub

End Class
<Serializable()>
<HitBearingAttribute(1, "Case2", "All")>
Public Class HitBearingCase2
    Inherits HitBearingBase

    Public Overrides Property OnePieceSupport() As SupportType
        Get
            Return SupportType.Fixed
        End Get
        Set(value As SupportType)
        End Set
    End Property

    ''' <summary>
    ''' The same rule applies here: the protected field is cleared, and ShiftSupportAllowed reports
    ''' False from construction on.
    ''' </summary>
    Public Sub New()
        _ShiftSupportAllowed = False
    End Sub

End Class
