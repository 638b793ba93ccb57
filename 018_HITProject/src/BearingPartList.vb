' Keeps an ordered list of bearing parts and relays the PropertyChanged events of its parts as
' this list's own event, so one subscription to the list sees part edits. Add, RemoveAt and Clear
' keep the handler subscriptions in step with the list contents. Each of them also raises a
' list-level event such as "BearingPartList.Add". SetXMLValues builds BearingPart objects from
' BearingPart child elements and appends them. GetXMLValues concatenates each part's own XML.
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Data

<Serializable()>
Public Class BearingPartList
    Implements IModel
    Implements IDataXMLValues
    Implements System.Collections.Generic.IEnumerable(Of IBearingPart)

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private _List As New List(Of IBearingPart)

    Default Public ReadOnly Property Item(ByVal index As Integer) As IBearingPart
        Get
            Return _List(index)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return _List.Count
        End Get
    End Property

    Public Sub Clear()
        ' Handlers are detached before the list is emptied, so removed parts no longer push events
        ' through this list.
        For i = 0 To _List.Count - 1
            RemoveHandler _List(i).PropertyChanged, AddressOf BearingPart_PropertyChanged
        Next
        _List.Clear()
        OnPropertyChanged("Clear")
    End Sub

    ''' <summary>
    ''' There is no null or duplicate check. A part added twice is subscribed twice and its changes
    ''' are relayed twice, and RemoveAt detaches only one of those subscriptions.
    ''' </summary>
    Public Sub Add(ByVal newBearingPart As IBearingPart)
        _List.Add(newBearingPart)
        AddHandler newBearingPart.PropertyChanged, AddressOf BearingPart_PropertyChanged
        OnPropertyChanged("Add")
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        RemoveHandler _List(index).PropertyChanged, AddressOf BearingPart_PropertyChanged
        _List.RemoveAt(index)
        OnPropertyChanged("RemoveAt")
    End Sub

    Public Function Contains(ByVal part As IBearingPart) As Boolean
        Return _List.Contains(part)
    End Function

    Public Function IndexOf(ByVal part As IBearingPart) As Integer
        Return _List.IndexOf(part)
    End Function


    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim result As String = String.Empty
        For i = 0 To _List.Count - 1
            result &= _List(i).GetXMLValues
        Next
        Return result
    End Function

    Public Sub SetXMLValues(xmlNode As Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        Dim paddingX As Double = 0
        ' Parts are appended to whatever the list already holds, and no list-level Add event is
        ' raised for them.
        Dim bearingParts As Xml.XmlNodeList = xmlNode.SelectNodes("BearingPart")
        For i = 0 To bearingParts.Count - 1
            Dim newPart As New BearingPart
            newPart.SetXMLValues(xmlNode:=bearingParts(i))
            ' Unsupported parts are dropped, and their span x0 + l is added to the x0 of the next
            ' kept part. Example: Unsupported x0 10 l 100 followed by Fixed x0 5 yields one Fixed
            ' part with x0 115. Padding left over after the last element is discarded.
            If newPart.Support <> SupportType.Unsupported Then
                AddHandler newPart.PropertyChanged, AddressOf BearingPart_PropertyChanged
                _List.Add(newPart)
                ' This runs after subscribing, so a nonzero padding raises a relayed
                ' "BearingPart.x0" event.
                newPart.x0(SellaVia.Measurement.Linear.mm) = newPart.x0(SellaVia.Measurement.Linear.mm) + paddingX
                paddingX = 0
            Else
                paddingX += newPart.x0(SellaVia.Measurement.Linear.mm) + newPart.l(SellaVia.Measurement.Linear.mm)
            End If
        Next
    End Sub

#Region "Events"
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs($"{Me.GetType.Name}.{info}"))
    End Sub

    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub


    ''' <summary>
    ''' Passes the part's sender and arguments on unchanged, so listeners see the part, not the
    ''' list, as sender.
    ''' </summary>
    Protected Sub BearingPart_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub
#End Region

#Region "IEnumerable"
    ''' <summary>
    ''' Returns the inner List enumerator, so adding or removing parts while enumerating throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of IBearingPart) Implements System.Collections.Generic.IEnumerable(Of IBearingPart).GetEnumerator
        Return _List.GetEnumerator
    End Function

    Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _List.GetEnumerator
    End Function
#End Region

End Class
