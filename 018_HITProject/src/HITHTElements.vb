' Holds the horizontal/tension element settings of a project: two point loads, two point moments,
' an on/off flag and two part lists, one for the X direction and one for the Y direction. Values
' can be read or set in any unit the caller passes, while the XML form always uses kN and kNm.
' Each setter raises PropertyChanged with a "TypeName.Property" name. Events from either part list
' are passed on unchanged, so a change deep inside a part reaches whoever listens to this object.
' GetXMLValues writes an <HTElements> element, and SetXMLValues reads it from the parent node that
' contains it.
Imports System.Linq
Imports System.Text
Imports System.ComponentModel
Imports System.Xml
Imports HIT.Contract
Imports HIT.Project.Contracts
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement
Imports SellaVia.Services

<Serializable>
Public Class HITHTElements
    Implements IDataXMLValues
    Implements IModel
    Implements IHTElements

    ''' <summary>
    ''' The quantities are stored as unit-aware objects, so a value set in one unit can be read back
    ''' in another; only the XML methods fix the unit to kN or kNm.
    ''' </summary>
    Private _loadsParallelToJoints As Pointload = Pointload.Create
    Private _loadsVerticalToJoints As Pointload = Pointload.Create
    Private _liftingMoments As PointMoment = PointMoment.Create
    Private _liftingMomentsY As PointMoment = PointMoment.Create
    Private _htElements As Boolean = False
    ''' <summary>
    ''' Both lists are created with the instance and are never reassigned, so the handlers attached
    ''' in the constructor stay attached for the object's whole life.
    ''' </summary>
    Private _XHTElementsParts As New HTElementPartList
    Private _YHTElementsParts As New HTElementPartList

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New()
        ' Subscribes to the lists' events so that adding, removing or editing a part is relayed
        ' through this object's PropertyChanged.
        AddHandler Me.XHTElementsParts.PropertyChanged, AddressOf HTElements_PropertyChanged
        AddHandler Me.YHTElementsParts.PropertyChanged, AddressOf HTElements_PropertyChanged
    End Sub

    Public ReadOnly Property XHTElementsParts As HTElementPartList
        Get
            Return _XHTElementsParts
        End Get
    End Property

    Public ReadOnly Property YHTElementsParts As HTElementPartList
        Get
            Return _YHTElementsParts
        End Get
    End Property

    Public Property HTElements As Boolean
        Get
            Return _htElements
        End Get
        Set(value As Boolean)
            ' Unlike the load and moment setters, this one raises PropertyChanged even when the
            ' value does not change.
            _htElements = value
            OnPropertyChanged("HTElements")
        End Set
    End Property

    Public Property LoadsParallelToJoints(unit As MeasurementUnit(Of Pointload)) As Double
        Get
            Return _loadsParallelToJoints.Value(unit)
        End Get
        Set(value As Double)
            ' The comparison is made in the caller's unit, so an event is raised only when the
            ' stored quantity actually changes.
            If _loadsParallelToJoints.Value(unit) <> value Then
                _loadsParallelToJoints.Value(unit) = value
                OnPropertyChanged("LoadsParallelToJoints")
            End If
        End Set
    End Property

    Public Property LoadsVerticalToJoints(unit As MeasurementUnit(Of Pointload)) As Double Implements IHTElements.LoadsVerticalToJoints
        Get
            Return _loadsVerticalToJoints.Value(unit)
        End Get
        Set(value As Double)
            If _loadsVerticalToJoints.Value(unit) <> value Then
                _loadsVerticalToJoints.Value(unit) = value
                OnPropertyChanged("LoadsVerticalToJoints")
            End If
        End Set
    End Property

    Public Property LiftingMoments(unit As MeasurementUnit(Of PointMoment)) As Double Implements IHTElements.LiftingMoments
        Get
            Return _liftingMoments.Value(unit)
        End Get
        Set(value As Double)
            If _liftingMoments.Value(unit) <> value Then
                _liftingMoments.Value(unit) = value
                OnPropertyChanged("LiftingMoments")
            End If
        End Set
    End Property

    Public Property LiftingMomentsY(unit As MeasurementUnit(Of PointMoment)) As Double Implements IHTElements.LiftingMomentsY
        Get
            Return _liftingMomentsY.Value(unit)
        End Get
        Set(value As Double)
            If _liftingMomentsY.Value(unit) <> value Then
                _liftingMomentsY.Value(unit) = value
                OnPropertyChanged("LiftingMomentsY")
            End If
        End Set
    End Property

    Protected Sub OnPropertyChanged(info As String)
        ' The event name is prefixed with the runtime type name, e.g. info "LiftingMoments" gives
        ' "HITHTElements.LiftingMoments".
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Protected Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Relays a child's event with its original sender and arguments, so listeners see e.g.
        ' "HTElementPart.Margin" rather than a name from this class.
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Private Sub HTElements_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub

    Public Sub SetXMLValues(xmlNode As XmlNode) Implements IDataXMLValues.SetXMLValues
        ' Expects the parent of <HTElements>, matching the element that GetXMLValues writes; if
        ' that child is missing, nothing is changed.
        If xmlNode Is Nothing Then Return
        Dim xmlHTElements = xmlNode.SelectSingleNode("HTElements")
        If xmlHTElements IsNot Nothing Then
            ' Fields are assigned directly, so loading raises no PropertyChanged for these values;
            ' 0.0 is passed as the default for a missing element.
            _loadsParallelToJoints.Value(Pointload.kN) = XML.GetAttributes(xmlHTElements.SelectSingleNode("LoadsParallelToJoints"), "value", 0.0)
            _loadsVerticalToJoints.Value(Pointload.kN) = XML.GetAttributes(xmlHTElements.SelectSingleNode("LoadsVerticalToJoints"), "value", 0.0)
            _liftingMoments.Value(PointMoment.kNm) = XML.GetAttributes(xmlHTElements.SelectSingleNode("LiftingMoments"), "value", 0.0)
            _liftingMomentsY.Value(PointMoment.kNm) = XML.GetAttributes(xmlHTElements.SelectSingleNode("LiftingMomentsY"), "value", 0.0)
            _htElements = XML.GetAttributes(xmlHTElements.SelectSingleNode("HTElements"), "value", False)
            Dim xmlParent = xmlHTElements.SelectSingleNode("XHTElementParts")
            ' Returns early here, so the Y list is read only when an XHTElementParts element is
            ' also present.
            If xmlParent Is Nothing Then Return
            ' Loaded parts are appended to whatever the list already holds, and each Add raises a
            ' relayed "HTElementPartList.Add" event.
            _XHTElementsParts.SetXMLValues(xmlParent)
            xmlParent = xmlHTElements.SelectSingleNode("YHTElementParts")
            If xmlParent Is Nothing Then Return
            _YHTElementsParts.SetXMLValues(xmlParent)
        End If
    End Sub

    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim xmlBuilder As New StringBuilder
        xmlBuilder.Append("<HTElements>")
        ' The "0.###" format keeps at most three decimals, e.g. 12.34567 kN is written as
        ' "12.346".
        xmlBuilder.Append(XML.ValueString("LoadsParallelToJoints", _loadsParallelToJoints.Value(Pointload.kN).ToString("0.###")))
        xmlBuilder.Append(XML.ValueString("LoadsVerticalToJoints", _loadsVerticalToJoints.Value(Pointload.kN).ToString("0.###")))
        xmlBuilder.Append(XML.ValueString("LiftingMoments", _liftingMoments.Value(PointMoment.kNm).ToString("0.###")))
        xmlBuilder.Append(XML.ValueString("LiftingMomentsY", _liftingMomentsY.Value(PointMoment.kNm).ToString("0.###")))
        xmlBuilder.Append(XML.ValueString("HTElements", _htElements.ToString()))
        ' The lists write only their items, so these wrapper elements are what SetXMLValues looks
        ' for; an empty list gives an empty wrapper.
        xmlBuilder.Append("<XHTElementParts>")
        xmlBuilder.Append(_XHTElementsParts.GetXMLValues)
        xmlBuilder.Append("</XHTElementParts>")
        xmlBuilder.Append("<YHTElementParts>")
        xmlBuilder.Append(_YHTElementsParts.GetXMLValues)
        xmlBuilder.Append("</YHTElementParts>")
        xmlBuilder.Append("</HTElements>")
        Return xmlBuilder.ToString
    End Function
End Class
