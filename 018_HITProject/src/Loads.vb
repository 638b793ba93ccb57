' Holds the load components chosen for the current design code and geometry case, passes on their
' change events, and writes and reads them as one Loads XML element. FillComponentList must run
' before SetXMLValues, because reading XML only fills values into components that already exist.
' Whenever the list is replaced, handlers are removed from the old items and attached to the new
' ones, so only current items feed PropertyChanged.
Imports System.ComponentModel
<Serializable> Public Class Loads
    Implements SellaVia.Data.IDataXMLValues, SellaVia.Common.IModel

    ''' <summary>
    ''' Nothing until FillComponentList runs, and Nothing again after it is called with an empty
    ''' design code or geometry case.
    ''' </summary>
    Private _Components As CloneList(Of ILoadData)
    ''' <summary>
    ''' Returns the live list, so items added or removed through it skip the handler bookkeeping.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public ReadOnly Property Components As List(Of ILoadData)
        Get
            Return _Components
        End Get
    End Property
    Public Sub FillComponentList(designCode As String, geometryCase As String)

        'UnRegister
        If Me._Components IsNot Nothing Then
            For index = 0 To Me._Components.Count - 1
                If TypeOf Me._Components.Item(index) Is SellaVia.Common.IModel Then
                    RemoveHandler (CType(Me._Components.Item(index), SellaVia.Common.IModel)).PropertyChanged, AddressOf Load_PropertyChanged
                End If
            Next
            Me._Components.Clear()
        End If

        Me._Components = HitLoadsFactory.FillList(designCode, geometryCase)

        If Me._Components IsNot Nothing Then
            ' Clone is applied before handlers are attached, so the handlers go on the cloned
            ' list's items rather than on the list FillList returned.
            Me._Components = Me._Components.Clone
            For index = 0 To Me._Components.Count - 1
                If TypeOf Me._Components.Item(index) Is SellaVia.Common.IModel Then
                    AddHandler (CType(Me._Components.Item(index), SellaVia.Common.IModel)).PropertyChanged, AddressOf Load_PropertyChanged
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the first component of type T, or Nothing when none matches or no list exists;
    ''' callers cast the result.
    ''' </summary>
    Public Function GetComponent(Of T)() As ILoadData
        If Me._Components Is Nothing Then Return Nothing
        For index = 0 To Me._Components.Count - 1
            If TypeOf Me._Components.Item(index) Is T Then
                Return Me._Components.Item(index)
            End If
        Next
        Return Nothing
    End Function

    Private Sub Load_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' The component stays the sender, so listeners can tell which one changed.
        Me.OnPropertyChanged(sender, e)
    End Sub


    Public Event PropertyChanged As PropertyChangedEventHandler Implements SellaVia.Common.IModel.PropertyChanged
    Protected Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub
    Public Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues
        Dim xmlStr As String = String.Empty
        xmlStr += "<Loads>"
        ' With no list an empty Loads element is written, and every item must implement
        ' IDataXMLValues. Items are written in list order.
        If Me._Components IsNot Nothing Then
            For Index = 0 To Me._Components.Count - 1
                xmlStr += CType(Me._Components.Item(Index), SellaVia.Data.IDataXMLValues).GetXMLValues
            Next
        End If
        xmlStr += "</Loads>"
        Return xmlStr
    End Function
    Public Sub SetXMLValues(xmlNode As System.Xml.XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        If xmlNode Is Nothing OrElse Me._Components Is Nothing Then Return
        ' xmlNode is the parent of the Loads element that GetXMLValues writes.
        Dim parentNode As System.Xml.XmlNode = xmlNode.SelectSingleNode("Loads")

        'Deregister
        For Index = 0 To Me._Components.Count - 1
            If TypeOf Me._Components.Item(Index) Is SellaVia.Common.IModel Then
                RemoveHandler (CType(Me._Components.Item(Index), SellaVia.Common.IModel)).PropertyChanged, AddressOf Load_PropertyChanged
            End If
        Next

        Me._Components = Me._Components.Clone

        'Register
        For Index = 0 To Me._Components.Count - 1
            If TypeOf Me._Components.Item(Index) Is SellaVia.Common.IModel Then
                AddHandler (CType(Me._Components.Item(Index), SellaVia.Common.IModel)).PropertyChanged, AddressOf Load_PropertyChanged
            End If
        Next

        If parentNode IsNot Nothing Then
            For Index = 0 To Me._Components.Count - 1
                ' Each component gets the same Loads node and picks out its own children. Without
                ' that node the list is still recloned, but no value changes.
                CType(Me._Components.Item(Index), SellaVia.Data.IDataXMLValues).SetXMLValues(parentNode)
            Next
        End If
    End Sub
End Class
