' Keeps an ordered list of HT element parts and relays each part's change events as its own. Add,
' RemoveAt and Clear attach or detach the relay handler and then raise a
' "HTElementPartList.<operation>" event. XML output is just the concatenated <HTElementPart>
' elements, with no wrapper. Loading appends a new HTElementPart for every <HTElementPart> child
' of the given node.
Imports System.Linq
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Xml
Imports HIT.Project.Contracts
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement

<Serializable>
Public Class HTElementPartList
    Implements IDataXMLValues
    Implements IModel
    Implements IEnumerable(Of IHTElementPart)

    ''' <summary>
    ''' Indexing, counting and enumeration all go straight to this list, so an index outside 0 to
    ''' Count - 1 throws as List does.
    ''' </summary>
    Private _List As New List(Of IHTElementPart)

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Default Public ReadOnly Property Item(index As Integer) As IHTElementPart
        Get
            Return _List(index)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return _List.Count
        End Get
    End Property

    Public Sub Clear()
        ' Detaches every item before clearing, so removed parts stop raising events through the
        ' list.
        For i As Integer = 0 To _List.Count - 1
            RemoveHandler _List.Item(i).PropertyChanged, AddressOf HTElementPart_PropertyChanged
        Next
        _List.Clear()
        OnPropertyChanged("Clear")
    End Sub

    Public Sub Add(newHTElementPart As IHTElementPart)
        ' Removing the handler first means adding the same instance again still leaves it with one
        ' relay handler, though the list then holds it twice.
        RemoveHandler newHTElementPart.PropertyChanged, AddressOf HTElementPart_PropertyChanged
        AddHandler newHTElementPart.PropertyChanged, AddressOf HTElementPart_PropertyChanged
        _List.Add(newHTElementPart)
        OnPropertyChanged("Add")
    End Sub

    Public Sub RemoveAt(index As Integer)
        ' If the same instance is held twice, this detaches the handler for both entries, so the
        ' one left behind is no longer relayed.
        RemoveHandler _List(index).PropertyChanged, AddressOf HTElementPart_PropertyChanged
        _List.RemoveAt(index)
        OnPropertyChanged("RemoveAt")
    End Sub

    Public Function Contains(item As IHTElementPart) As Boolean
        Return _List.Contains(item)
    End Function

    Public Function IndexOf(item As IHTElementPart) As Integer
        Return _List.IndexOf(item)
    End Function

    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        ' An empty list gives an empty string, so the caller's wrapper element comes out empty.
        Dim xml As String = String.Empty
        For i As Integer = 0 To _List.Count - 1
            xml &= _List(i).GetXMLValues
        Next
        Return xml
    End Function

    Public Sub SetXMLValues(xmlNode As XmlNode) Implements IDataXMLValues.SetXMLValues
        Dim xmlListDeclarations As XmlNodeList
        ' Only direct <HTElementPart> children are selected; the list is not cleared first, so
        ' loading twice doubles the parts.
        xmlListDeclarations = xmlNode.SelectNodes("HTElementPart")
        For i As Integer = 0 To xmlListDeclarations.Count - 1
            Dim htElementPart As New HTElementPart
            htElementPart.SetXMLValues(xmlListDeclarations(i))
            ' Goes through Add so each loaded part gets the relay handler, and raises one "Add"
            ' event per part.
            Add(htElementPart)
        Next
    End Sub

    Protected Overloads Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Protected Overloads Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Protected Sub HTElementPart_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of IHTElementPart) Implements IEnumerable(Of IHTElementPart).GetEnumerator
        Return _List.GetEnumerator
    End Function

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _List.GetEnumerator
    End Function

End Class
