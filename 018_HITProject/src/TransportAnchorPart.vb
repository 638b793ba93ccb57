' Models transport anchors as three serializable layers: a part with margin, width, number and
' name; a list of parts; and a container holding an on/off flag with one list for the X direction
' and one for Y. Property changes bubble upward. A part raises PropertyChanged named
' "TransportAnchorPart.<property>", the list forwards those events unchanged and adds its own Add,
' RemoveAt and Clear events, and the container forwards both lists, so one handler on
' TransportAnchors sees every edit. GetXMLValues and SetXMLValues round-trip the same element
' layout, with lengths always in millimetres.
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Measurement

''' <summary> TransportAnchorPart </summary>
''' <remarks> このクラスは ITransportAnchorPart を実装しています。</remarks>
<Serializable>
Public Class TransportAnchorPart
    Implements SellaVia.Data.IDataXMLValues
    Implements IModel
    Implements ITransportAnchorPart

#Region "ITransportAnchorPart"
    ''' <summary>
    ''' Lengths are kept as Linear quantities so callers can use any linear unit; the defaults are a
    ''' 0 mm margin and a 250 mm width.
    ''' </summary>
    Private _margin As Linear = Linear.Create(0, Linear.mm)
    Private _width As Linear = Linear.Create(250, Linear.mm)
    Private _no As Integer = 0
    ''' <summary>
    ''' Field initializers run in order, so this uses _no = 0 and yields "TA0"; later changes to No
    ''' do not rename the part.
    ''' </summary>
    Private _name As String = "TA" & _no

    ''' <summary> Margin [mm] </summary>
    Public Overloads Property Margin(unit As MeasurementUnit(Of Linear)) As Double Implements ITransportAnchorPart.Margin
        Get
            Return _margin.Value(unit)
        End Get
        Set
            ' The comparison is done in the caller's unit, and the event is raised only when the
            ' value differs.
            If _margin.Value(unit) <> Value Then
                _margin.Value(unit) = Value
                OnPropertyChanged("Margin")
            End If
        End Set
    End Property

    ''' <summary> Width [mm] </summary>
    Public Overloads Property Width(unit As MeasurementUnit(Of Linear)) As Double Implements ITransportAnchorPart.Width
        Get
            Return _width.Value(unit)
        End Get
        Set
            If _width.Value(unit) <> Value Then
                _width.Value(unit) = Value
                OnPropertyChanged("Width")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No is not mapped to ITransportAnchorPart, so code holding only the interface cannot reach
    ''' it, but it is still saved to XML.
    ''' </summary>
    Public Overloads Property No As Integer
        Get
            Return _no
        End Get
        Set(ByVal value As Integer)
            If _no <> value Then
                _no = value
                OnPropertyChanged("No")
            End If
        End Set
    End Property

    Public Overloads Property Name As String Implements ITransportAnchorPart.Name
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' Equal names raise no event; the XML element for this value is TAName.
            If _name <> value Then
                _name = value
                OnPropertyChanged("Name")
            End If
        End Set
    End Property

#Region "Notification"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overloads Sub OnPropertyChanged(info As String)
        ' Subscribers receive "TypeName.Property". For example, setting Width raises
        ' "TransportAnchorPart.Width", which is the string forwarded up through the list and the
        ' container.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub
#End Region

#Region "IDataXMLValues"
    ''' <summary>
    ''' Fields are assigned directly, bypassing the setters, so loading raises no PropertyChanged,
    ''' and a Nothing node leaves every field as it was. The last GetAttributes argument is the
    ''' fallback value.
    ''' </summary>
    Public Sub SetXMLValues(xmlNode As Xml.XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        If Not xmlNode Is Nothing Then
            Me._margin.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("Margin"), "value", 0.0)
            Me._width.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("Width"), "value", 0.0)
            Me._no = SellaVia.XML.GetAttributes(Of Integer)(xmlNode.SelectSingleNode("No"), "value", 0)
            Me._name = SellaVia.XML.GetAttributes(Of String)(xmlNode.SelectSingleNode("TAName"), "value", "")
        End If
    End Sub

    Public Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues
        Dim buildXML As New System.Text.StringBuilder
        buildXML.Append("<TransportAnchorPart>")
        ' "0.#" keeps at most one decimal: 12.34 mm is written as "12.3", so a save and reload
        ' drops the rest, while 250 is written as "250".
        buildXML.Append(SellaVia.XML.ValueString("Margin", Me._margin.Value(Linear.mm).ToString("0.#")))
        buildXML.Append(SellaVia.XML.ValueString("Width", Me._width.Value(Linear.mm).ToString("0.#")))
        buildXML.Append(SellaVia.XML.ValueString("No", Me._no.ToString))
        ' A Nothing name is written as an empty value.
        buildXML.Append(SellaVia.XML.ValueString("TAName", If(Me._name, String.Empty)))
        buildXML.Append("</TransportAnchorPart>")
        Return buildXML.ToString()
    End Function
#End Region
#End Region

End Class

''' <summary> TransportAnchorPartList </summary>
''' <remarks> このクラスは ITransportAnchorPart のリストです。</remarks>
<Serializable>
Public Class TransportAnchorPartList
    Implements SellaVia.Data.IDataXMLValues
    Implements IModel
    Implements IEnumerable(Of ITransportAnchorPart)

#Region "ITransportAnchorPartList"
    ''' <summary>
    ''' Items are typed as the interface, but Clear, Add and RemoveAt DirectCast each one to
    ''' INotifyPropertyChanged, so an item that does not implement it makes those calls throw
    ''' InvalidCastException.
    ''' </summary>
    Private _List As New List(Of ITransportAnchorPart)

    ''' <summary> ITransportAnchorPart の取得 </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As ITransportAnchorPart
        Get
            Return Me._List.Item(index)
        End Get
    End Property

    ''' <summary> ITransportAnchorPart 数の取得 </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return Me._List.Count
        End Get
    End Property

    ''' <summary> すべての ITransportAnchorPart を削除 </summary>
    Public Sub Clear()
        ' Handlers are detached first so that parts leaving the list stop forwarding their events
        ' through it.
        For i As Integer = 0 To Me._List.Count - 1
            RemoveHandler DirectCast(Me._List(i), INotifyPropertyChanged).PropertyChanged, AddressOf TransportAnchorPart_PropertyChanged
        Next
        Me._List.Clear()
        ' One "TransportAnchorPartList.Clear" event is raised for the whole list, even when it was
        ' already empty.
        OnPropertyChanged("Clear")
    End Sub

    ''' <summary> ITransportAnchorPart の追加 </summary>
    Public Sub Add(ByVal newTransportAnchorPart As ITransportAnchorPart)
        ' Removing before adding leaves exactly one subscription when the same instance is added
        ' again; RemoveHandler with an unattached handler does nothing.
        RemoveHandler DirectCast(newTransportAnchorPart, INotifyPropertyChanged).PropertyChanged, AddressOf TransportAnchorPart_PropertyChanged
        AddHandler DirectCast(newTransportAnchorPart, INotifyPropertyChanged).PropertyChanged, AddressOf TransportAnchorPart_PropertyChanged
        Me._List.Add(newTransportAnchorPart)
        OnPropertyChanged("Add")
    End Sub

    ''' <summary> ITransportAnchorPart の除外 </summary>
    Public Sub RemoveAt(ByVal index As Integer)
        ' An invalid index throws from the Item lookup here, before the handler or the list is
        ' touched.
        RemoveHandler DirectCast(Me._List.Item(index), INotifyPropertyChanged).PropertyChanged, AddressOf TransportAnchorPart_PropertyChanged
        Me._List.RemoveAt(index)
        OnPropertyChanged("RemoveAt")
    End Sub

    ''' <summary> ITransportAnchorPart の包含状態の取得 </summary>
    Public Function Contains(ByVal item As ITransportAnchorPart) As Boolean
        ' List equality is used; TransportAnchorPart does not override Equals, so for it this is
        ' reference identity.
        Return Me._List.Contains(item)
    End Function

    ''' <summary> ITransportAnchorPart の検索および Index の取得 </summary>
    Public Function IndexOf(ByVal item As ITransportAnchorPart) As Integer
        Return Me._List.IndexOf(item)
    End Function

#Region "IDataXMLValues"
    ''' <summary>
    ''' Returns the parts' elements back to back with no wrapper; TransportAnchors supplies the X or
    ''' Y element around them. An empty list yields an empty string.
    ''' </summary>
    Public Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues
        Dim strRet As String = String.Empty

        For i As Integer = 0 To Me._List.Count - 1
            strRet &= Me._List(i).GetXMLValues
        Next

        Return strRet
    End Function

    Public Sub SetXMLValues(xmlNode As System.Xml.XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        ' xmlNode must not be Nothing. Only direct TransportAnchorPart children are matched. Parts
        ' are appended to the existing ones rather than replacing them, each through Add, so every
        ' loaded part raises an Add event.
        Dim xmlNodes As System.Xml.XmlNodeList = xmlNode.SelectNodes("TransportAnchorPart")

        For i As Integer = 0 To xmlNodes.Count - 1
            Dim anchorPart As New TransportAnchorPart()
            anchorPart.SetXMLValues(xmlNodes.Item(i))
            Me.Add(anchorPart)
        Next
    End Sub
#End Region

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overloads Sub OnPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub

    ''' <summary>
    ''' Forwards a part's event with its original sender and arguments, so subscribers see the part,
    ''' not the list, as the sender.
    ''' </summary>
    Protected Overloads Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Protected Sub TransportAnchorPart_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub
#End Region

#Region "IEnumerable"
    Public Function GetEnumerator() As IEnumerator(Of ITransportAnchorPart) Implements IEnumerable(Of ITransportAnchorPart).GetEnumerator
        Return CType(_List.GetEnumerator(), IEnumerator(Of ITransportAnchorPart))
    End Function

    Private Function System_Collections_IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _List.GetEnumerator()
    End Function
#End Region
#End Region

End Class

''' <summary> TransportAnchors </summary>
''' <remarks> このクラスは ITransportAnchors を実装しています。</remarks>
<Serializable>
Public Class TransportAnchors
    Implements SellaVia.Data.IDataXMLValues
    Implements IModel
    Implements ITransportAnchors

#Region "ITransportAnchors"
    ''' <summary> Transport Anchor on/off </summary>
    Private _transportAnchors As Boolean = False
    ''' <summary> TransportAnchorPartList for X-direction </summary>
    Private _XTransportAnchorParts As New TransportAnchorPartList
    ''' <summary> TransportAnchorPartList for y-direction </summary>
    Private _YTransportAnchorParts As New TransportAnchorPartList

    ''' <summary>
    ''' Both lists are created with the object and never replaced, so these two subscriptions cover
    ''' every part event for its lifetime.
    ''' </summary>
    Public Sub New()
        AddHandler _XTransportAnchorParts.PropertyChanged, AddressOf TransportAnchors_PropertyChanged
        AddHandler _YTransportAnchorParts.PropertyChanged, AddressOf TransportAnchors_PropertyChanged
    End Sub

    ''' <summary> X-direction TransportAnchorPartList </summary>
    Public ReadOnly Property XTransportAnchorParts As TransportAnchorPartList Implements ITransportAnchors.XTransportAnchorParts
        Get
            Return Me._XTransportAnchorParts
        End Get
    End Property

    ''' <summary> y-direction TransportAnchorPartList </summary>
    Public ReadOnly Property YTransportAnchorParts As TransportAnchorPartList Implements ITransportAnchors.YTransportAnchorParts
        Get
            Return Me._YTransportAnchorParts
        End Get
    End Property

    ''' <summary> Transport Anchor on/off </summary>
    Public Property TransportAnchors As Boolean
        Get
            Return _transportAnchors
        End Get
        Set
            ' Unlike the part setters, this raises the event even when the value is unchanged.
            _transportAnchors = Value
            OnPropertyChanged("TransportAnchors")
        End Set
    End Property

#Region "Notification"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overloads Sub OnPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub
    Protected Overloads Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Private Sub TransportAnchors_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub
#End Region

#Region "IDataXMLValues"
    ''' <summary>
    ''' Expects the parent of the TransportAnchors element, matching the nesting GetXMLValues
    ''' writes, where an inner TransportAnchors element holds the flag. The flag is set without an
    ''' event, but list loading goes through Add and raises forwarded events. The lists are not
    ''' cleared first.
    ''' </summary>
    Public Sub SetXMLValues(xmlNode As Xml.XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        If Not xmlNode Is Nothing Then
            Dim xmlTransportAnchors As Xml.XmlNode = xmlNode.SelectSingleNode("TransportAnchors")
            If xmlTransportAnchors IsNot Nothing Then
                Me._transportAnchors = SellaVia.XML.GetAttributes(Of Boolean)(xmlTransportAnchors.SelectSingleNode("TransportAnchors"), "value", False)

                Dim xmlTransportAnchorParts As Xml.XmlNode = xmlTransportAnchors.SelectSingleNode("XTransportAnchorParts")
                If xmlTransportAnchorParts IsNot Nothing Then
                    Me._XTransportAnchorParts.SetXMLValues(xmlTransportAnchorParts)

                    ' Y parts are read only inside the X branch, so both list elements are
                    ' expected together, as GetXMLValues always writes them.
                    xmlTransportAnchorParts = xmlTransportAnchors.SelectSingleNode("YTransportAnchorParts")
                    If xmlTransportAnchorParts IsNot Nothing Then
                        Me._YTransportAnchorParts.SetXMLValues(xmlTransportAnchorParts)
                    End If
                End If
            End If
        End If
    End Sub

    Public Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues
        Dim builder As New System.Text.StringBuilder
        builder.Append("<TransportAnchors>")
        ' Boolean.ToString writes "True" or "False".
        builder.Append(SellaVia.XML.ValueString("TransportAnchors", Me._transportAnchors.ToString))

        ' Both list elements are written even when empty, for example
        ' <XTransportAnchorParts></XTransportAnchorParts>.
        builder.Append("<XTransportAnchorParts>")
        builder.Append(Me._XTransportAnchorParts.GetXMLValues())
        builder.Append("</XTransportAnchorParts>")

        builder.Append("<YTransportAnchorParts>")
        builder.Append(Me._YTransportAnchorParts.GetXMLValues())
        builder.Append("</YTransportAnchorParts>")

        builder.Append("</TransportAnchors>")
        Return builder.ToString()
    End Function
#End Region
#End Region

End Class
