' Holds one bearing segment: its start x0, length l, support type, height-offset type and width,
' and concrete cover. Each length is kept in a Linear and read or written in whatever unit the
' caller passes. When a value setter changes a value, it raises PropertyChanged with a name
' prefixed by the runtime type name, and BearingPartList relays that upward. GetXMLValues and
' SetXMLValues round-trip the same attributes in millimetres. Loading writes fields directly, so
' it raises no events. Errors and ClassType are not part of the XML.
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Data
Imports HIT.Contract

<Serializable()>
Public Class BearingPart
    Implements IModel
    Implements IDataXMLValues
    Implements IBearingPart

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private _x0 As Linear = Linear.Create(unit:=Linear.mm)
    ''' <summary>
    ''' Reads and writes go through the unit the caller passes. The equality check returns early, so
    ''' assigning the current value raises no event.
    ''' </summary>
    Public Property x0(ByVal unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.x0
        Get
            Return _x0.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _x0.Value(unit) = value Then Return
            _x0.Value(unit) = value
            OnPropertyChanged("x0")
        End Set
    End Property
    ''' <summary>
    ''' Starts at 250 mm. SetXMLValues falls back to 0 when the l attribute is missing, so a loaded
    ''' part without it has length 0, not 250.
    ''' </summary>
    Private _l As Linear = Linear.Create(unit:=Linear.mm, value:=250)
    Public Property l(ByVal unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.l
        Get
            Return _l.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _l.Value(unit) = value Then Return
            ' Unlike the other lengths, l is stored through SetRoundedValue rather than a plain
            ' Value assignment. The equality check above compares the unrounded input.
            _l.SetRoundedValue(value, unit)
            OnPropertyChanged("l")
        End Set
    End Property


    Private _Support As SupportType = SupportType.Fixed
    Public Property Support() As SupportType Implements IBearingPart.Support
        Get
            Return _Support
        End Get
        Set(value As SupportType)
            If _Support = value Then Exit Property
            _Support = value
            OnPropertyChanged("Support")
        End Set
    End Property
    ''' <summary>
    ''' Excluded from serialization, so after deserializing the field is Nothing until the Errors
    ''' getter creates a fresh item.
    ''' </summary>
    <NonSerialized()>
    Private m_bearingPartErrorItem As BearingPartErrorItem

    ''' <summary>
    ''' ClassType is neither written by GetXMLValues nor read by SetXMLValues, and setting it raises
    ''' no PropertyChanged.
    ''' </summary>
    Public Property ClassType As BearingClassType Implements IBearingPart.ClassType

    Public Property Errors() As BearingPartErrorItem Implements IBearingPart.Errors
        Get
            ' Created on first read, and again after Nothing has been assigned, so the getter
            ' never returns Nothing.
            If m_bearingPartErrorItem Is Nothing Then m_bearingPartErrorItem = New BearingPartErrorItem
            Return m_bearingPartErrorItem
        End Get
        Set(ByVal value As BearingPartErrorItem)
            m_bearingPartErrorItem = value
        End Set
    End Property

#Region "Overrides"

    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        ' Lengths are written in mm with the format "0.#", keeping at most one decimal: 12.34 mm
        ' is saved as "12.3" and 250 as "250". Finer precision is lost on a save and reload.
        GetXMLValues = XML.ValueString("BearingPart",
                             "x0", _x0.Value(SellaVia.Measurement.Linear.mm).ToString("0.#"),
                             "l", _l.Value(SellaVia.Measurement.Linear.mm).ToString("0.#"),
                             "Support", Me._Support.ToString,
                             "HeightOffsetType", _HeightOffsetType.ToString(),
                             "HeightOffsetWidth", _HeightOffsetWidth.Value(SellaVia.Measurement.Linear.mm).ToString("0.#"),
                             "ConcreteCover", m_concreteCover.Value(SellaVia.Measurement.Linear.mm).ToString("0.#"))
    End Function

    Public Sub SetXMLValues(xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        ' Fallbacks when an attribute is missing are x0 0, l 0, Support Fixed, HeightOffsetType
        ' PositiveAtStart and HeightOffsetWidth 200 mm. Fields are set directly, so no
        ' PropertyChanged is raised during the load.
        _x0.Value(Linear.mm) = XML.GetAttributes(Of Double)(xmlNode, "x0", 0)
        _l.Value(Linear.mm) = XML.GetAttributes(Of Double)(xmlNode, "l", 0)
        _Support = XML.ParseEnum(Of SupportType)(xmlNode, "Support", SupportType.Fixed)
        _HeightOffsetType = XML.ParseEnum(Of HeightOffsetType)(xmlNode, "HeightOffsetType", HeightOffsetType.PositiveAtStart)
        _HeightOffsetWidth.Value(Linear.mm) = XML.GetAttributes(Of Double)(xmlNode, "HeightOffsetWidth", 200)
        ' Default cover comes from Geometry/nomC three levels above this node, falling back to
        ' 30 mm. If that node cannot be reached, the 30 mm fallback is used.
        Dim nomCNode As System.Xml.XmlNode = xmlNode.ParentNode?.ParentNode?.ParentNode?.SelectSingleNode("Geometry")?.SelectSingleNode("nomC")
        Dim nomC As Double = If(nomCNode Is Nothing, 30.0, XML.GetAttributes(Of Double)(nomCNode, "value", 30))
        m_concreteCover.Value(Linear.mm) = XML.GetAttributes(Of Double)(xmlNode, "ConcreteCover", nomC)
    End Sub

    Protected Sub OnPropertyChanged(ByVal info As String)
        ' The name is built from the runtime type, for example "BearingPart.x0", so listeners that
        ' match on property names must expect this prefixed form.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs($"{Me.GetType.Name}.{info}"))
    End Sub
#End Region

    Private _HeightOffsetType As HeightOffsetType = HeightOffsetType.PositiveAtStart
    Public Property HeightOffsetType() As HeightOffsetType Implements IBearingPart.HeightOffsetType
        Get
            Return _HeightOffsetType
        End Get
        Set(value As HeightOffsetType)
            If _HeightOffsetType = value Then Exit Property
            _HeightOffsetType = value
            OnPropertyChanged("HeightOffsetType")
        End Set
    End Property

    ''' <summary>
    ''' The default width of 200 mm matches the fallback SetXMLValues uses when HeightOffsetWidth is
    ''' missing.
    ''' </summary>
    Private _HeightOffsetWidth As Linear = Linear.Create(value:=200, unit:=Linear.mm)

    Public Property HeightOffsetWidth(ByVal unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.HeightOffsetWidth
        Get
            Return _HeightOffsetWidth.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _HeightOffsetWidth.Value(unit) = value Then Return
            _HeightOffsetWidth.Value(unit) = value
            OnPropertyChanged("HeightOffsetWidth")
        End Set
    End Property

    ''' <summary>
    ''' A new part gets 35 mm. A loaded part without a ConcreteCover attribute takes nomC or 30 mm
    ''' instead.
    ''' </summary>
    Private m_concreteCover As Linear = Linear.Create(value:=35, unit:=Linear.mm)

    Public Property ConcreteCover(ByVal unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.ConcreteCover
        Get
            Return m_concreteCover.Value(unit)
        End Get
        Set(ByVal value As Double)
            If m_concreteCover.Value(unit) = value Then Return
            m_concreteCover.Value(unit) = value
            OnPropertyChanged("ConcreteCover")
        End Set
    End Property
End Class
