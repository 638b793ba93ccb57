' Groups the special elements of a project, the HT elements and the transport anchors, into one
' model with a single change event and one <SpecialElements> XML block. The property setters keep
' event subscriptions in step with the current child objects, so changes from either child are
' relayed with their original sender. Reading and writing are delegated to the children, which
' each find their own element inside <SpecialElements>.
Imports System.Text
Imports System.Xml
Imports System.ComponentModel
Imports HIT.Contract
Imports HIT.Project.Contracts

Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement


<Serializable>
Public Class HITSpecialElements
    Implements IDataXMLValues
    Implements IModel
    Implements ISpecialElements


    Public Sub New()
        ' Assigned through the properties rather than the fields so that the setters attach the
        ' change handlers.
        Me.HTElements = New HITHTElements
        Me.TransportAnchors = New TransportAnchors
    End Sub

    Public Property HTElements As HITHTElements Implements ISpecialElements.HTElements
        Get
            Return _HTElements
        End Get
        Set(value As HITHTElements)
            ' Detaches from the old child before replacing it, so a replaced object no longer
            ' raises events through this one.
            If _HTElements IsNot Nothing Then RemoveHandler _HTElements.PropertyChanged, AddressOf HITSpecialElements_PropertyChanged
            _HTElements = value
            If _HTElements IsNot Nothing Then AddHandler _HTElements.PropertyChanged, AddressOf HITSpecialElements_PropertyChanged
            OnPropertyChanged("HTElements")
        End Set
    End Property
    Private _HTElements As HITHTElements


    Public Property TransportAnchors As TransportAnchors Implements ISpecialElements.TransportAnchors
        Get
            Return _TransportAnchors
        End Get
        Set(value As TransportAnchors)
            If _TransportAnchors IsNot Nothing Then RemoveHandler _TransportAnchors.PropertyChanged, AddressOf HITSpecialElements_PropertyChanged
            _TransportAnchors = value
            If _TransportAnchors IsNot Nothing Then AddHandler _TransportAnchors.PropertyChanged, AddressOf HITSpecialElements_PropertyChanged
            OnPropertyChanged("TransportAnchors")
        End Set
    End Property
    Private _TransportAnchors As TransportAnchors

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Overloads Sub OnPropertyChanged(ByVal info As String)
        ' Raises names such as "HITSpecialElements.TransportAnchors".
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Private Sub HITSpecialElements_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Forwards a child's event unchanged, keeping the innermost sender and name.
        OnPropertyChanged(sender, e)
    End Sub
    Protected Overloads Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Public Sub SetXMLValues(ByVal xmlNode As XmlNode) Implements IDataXMLValues.SetXMLValues
        If xmlNode Is Nothing Then Return
        Dim xmlSpecialElements = xmlNode.SelectSingleNode("SpecialElements")
        If xmlSpecialElements IsNot Nothing Then
            ' Both children receive the same <SpecialElements> node, and each selects its own
            ' child element from it.
            Me.HTElements.SetXMLValues(xmlSpecialElements)
            Me.TransportAnchors.SetXMLValues(xmlSpecialElements)
        End If
    End Sub

    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim xml As New StringBuilder
        xml.Append("<SpecialElements>")
        xml.Append(HTElements.GetXMLValues)
        ' Both children are written in sequence inside one wrapper, in the same structure that
        ' SetXMLValues reads.
        xml.Append(_TransportAnchors.GetXMLValues)
        xml.Append("</SpecialElements>")
        Return xml.ToString
    End Function

End Class
