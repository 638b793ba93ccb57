' Holds one extra line load acting along the x or y axis: a position x and y, a length l, and
' three load intensities g, p and Snow, each kept as a unit-aware measurement. A second type keeps
' a list of these loads. Each value is read and written through a property that takes the unit to
' use, and each setter raises PropertyChanged only when the value in that unit actually changes.
' Both types write to XML in fixed units (mm for lengths, kN/m for loads) and load back from an
' XmlNode. The list subscribes to each added item's PropertyChanged and re-raises it, so one
' listener on the list sees edits to any entry as well as Add, RemoveAt and Clear.
Imports System.ComponentModel
Imports System.Xml
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement
''' <summary>
''' applied along axis x or axis y
''' </summary>
<Serializable()>
Public Class ExtraLineLoad
    Implements IDataXMLValues
    Implements IModel
    Public Enum DirectionType
        X
        Y
    End Enum

    ''' <summary>
    ''' Starts as X, and SetXMLValues passes X as the default when it reads the Direction attribute.
    ''' </summary>
    Private _Direction As DirectionType = DirectionType.X
    Public Property Direction As DirectionType
        Get
            Return _Direction
        End Get
        Set(value As DirectionType)
            _Direction = value
        End Set
    End Property
    ''' <summary>
    ''' The length is stored as a Linear created in mm; the unit argument on the property only
    ''' converts on read and write, so callers may use any Linear unit.
    ''' </summary>
    Private _x As Linear = Linear.Create(0, Linear.mm)
    ''' <summary>
    ''' This is the default property, so obj(Linear.mm) on an ExtraLineLoad reads or writes x.
    ''' </summary>
    Default Public Property x(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return _x.Value(unit)
        End Get
        Set(ByVal value As Double)
            ' The comparison is made in the caller's unit, so assigning the value already held
            ' raises no event.
            If _x.Value(unit) <> value Then
                _x.Value(unit) = value
                OnPropertyChanged("x")
            End If
        End Set
    End Property
    Private _y As Linear = Linear.Create(0, Linear.mm)
    Public Property y(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return _y.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _y.Value(unit) <> value Then
                _y.Value(unit) = value
                OnPropertyChanged("y")
            End If
        End Set
    End Property
    Private _l As Linear = Linear.Create(0, Linear.mm)
    Public Property l(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return _l.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _l.Value(unit) <> value Then
                _l.Value(unit) = value
                OnPropertyChanged("l")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The load intensities start at zero, which is the same in any unit.
    ''' </summary>
    Private _p As Lineload = Lineload.Create(0)
    Public Property p(ByVal unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _p.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _p.Value(unit) <> value Then
                _p.Value(unit) = value
                OnPropertyChanged("p")
            End If
        End Set
    End Property
    Private _g As Lineload = Lineload.Create(0)
    Public Property g(ByVal unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _g.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _g.Value(unit) <> value Then
                _g.Value(unit) = value
                OnPropertyChanged("g")
            End If
        End Set
    End Property
    Private _snow As Lineload = Lineload.Create(0)
    Public Property Snow(ByVal unit As MeasurementUnit(Of Lineload)) As Double
        Get
            Return _snow.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _snow.Value(unit) <> value Then
                _snow.Value(unit) = value
                OnPropertyChanged("Snow")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lengths are written in mm with the format "0.#", which keeps at most one decimal (12.34 mm
    ''' becomes "12.3"), and loads in kN/m with up to five decimals. SetXMLValues reads the same
    ''' attribute names in the same units.
    ''' </summary>
    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim returnString As String = String.Empty
        Return SellaVia.XML.ValueString("ExtraLineLoad",
                                "Direction", _Direction.ToString,
                                "x", Me._x.Value(Linear.mm).ToString("0.#"),
                                "y", Me._y.Value(Linear.mm).ToString("0.#"),
                                "l", Me._l.Value(Linear.mm).ToString("0.#"),
                                                    "g", Me._g.Value(Lineload.kN_m).ToString("0.#####"),
                                                    "p", Me._p.Value(Lineload.kN_m).ToString("0.#####"),
                                                    "Snow", Me._snow.Value(Lineload.kN_m).ToString("0.#####")
                                )
    End Function

    Public Sub SetXMLValues(xmlNode As XmlNode) Implements IDataXMLValues.SetXMLValues
        ' The backing fields are assigned directly, so loading raises no PropertyChanged; each
        ' read passes its own default (X or 0) to the SellaVia.XML helpers.
        _Direction = SellaVia.XML.ParseEnum(Of DirectionType)(xmlNode, "Direction", DirectionType.X)
        Me._x.Value(Linear.mm) = SellaVia.XML.GetAttributes(xmlNode, "x", 0R)
        Me._y.Value(Linear.mm) = SellaVia.XML.GetAttributes(xmlNode, "y", 0R)
        Me._l.Value(Linear.mm) = SellaVia.XML.GetAttributes(xmlNode, "l", 0R)

        Me._g.Value(Lineload.kN_m) = SellaVia.XML.GetAttributes(xmlNode, "g", 0R)
        Me._p.Value(Lineload.kN_m) = SellaVia.XML.GetAttributes(xmlNode, "p", 0R)
        Me._snow.Value(Lineload.kN_m) = SellaVia.XML.GetAttributes(xmlNode, "Snow", 0R)
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements IModel.PropertyChanged
    ''' <summary>
    ''' The event name is prefixed with the runtime type name, so setting p gives "ExtraLineLoad.p".
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub
End Class
''' <summary>
''' Extra line load list
''' </summary>
<Serializable()>
Public Class ExtraLineLoadList
    Implements IDataXMLValues
    Implements IModel
    ''' <summary>
    ''' Each item added through Add gets ExtraLineLoad_PropertyChanged attached; RemoveAt and Clear
    ''' detach it again, so items should only enter or leave through these methods.
    ''' </summary>
    Private _List As New List(Of ExtraLineLoad)

    Public Event PropertyChanged As PropertyChangedEventHandler Implements IModel.PropertyChanged

    Default Public ReadOnly Property Item(index As Integer) As ExtraLineLoad
        Get
            Return _List(index)
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            Return _List.Count
        End Get
    End Property

    ''' <summary>
    ''' The forwarding handler is detached from every item before the list is emptied, so dropped
    ''' items stop raising events through this list. One "ExtraLineLoadList.Clear" notification
    ''' follows, even when the list was already empty.
    ''' </summary>
    Public Sub Clear()
        For i As Integer = 0 To _List.Count - 1
            RemoveHandler _List(i).PropertyChanged, AddressOf ExtraLineLoad_PropertyChanged
        Next
        _List.Clear()
        Me.OnPropertyChanged("Clear")
    End Sub

    ''' <summary>
    ''' Duplicates are accepted; adding the same instance twice attaches the handler twice, so its
    ''' edits are then forwarded twice.
    ''' </summary>
    Public Sub Add(ByVal newExtraLineLoad As ExtraLineLoad)
        _List.Add(newExtraLineLoad)
        AddHandler newExtraLineLoad.PropertyChanged, AddressOf ExtraLineLoad_PropertyChanged
        Me.OnPropertyChanged("Add")
    End Sub

    Public Function Contains(item As ExtraLineLoad) As Boolean
        Return _List.Contains(item)
    End Function

    Public Function IndexOf(item As ExtraLineLoad) As Integer
        Return _List.IndexOf(item)
    End Function

    Public Sub RemoveAt(index As Integer)
        ' The handler is detached first, while the index still refers to this item. An
        ' out-of-range index throws from the List indexer before anything changes.
        RemoveHandler _List(index).PropertyChanged, AddressOf ExtraLineLoad_PropertyChanged
        _List.RemoveAt(index)
        Me.OnPropertyChanged("RemoveAt")
    End Sub


    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim returnString As String = String.Empty
        ' An empty list still yields the wrapper element
        ' "<ExtraLineLoadList></ExtraLineLoadList>".
        returnString += "<ExtraLineLoadList>"
        For i As Integer = 0 To _List.Count - 1
            returnString += _List.Item(i).GetXMLValues
        Next
        returnString += "</ExtraLineLoadList>"
        Return returnString
    End Function

    ''' <summary>
    ''' Expects the parent of the ExtraLineLoadList element; if that child is missing, nothing
    ''' changes. Loaded entries are appended through Add, so existing items stay and each new entry
    ''' raises an "Add" notification.
    ''' </summary>
    Public Sub SetXMLValues(xmlNode As XmlNode) Implements IDataXMLValues.SetXMLValues
        Dim o As XmlNode = xmlNode.SelectSingleNode("ExtraLineLoadList")
        If o IsNot Nothing Then

            Dim oNodeList As XmlNodeList = o.SelectNodes("ExtraLineLoad")
            For i As Integer = 0 To oNodeList.Count - 1
                Dim tmp As New ExtraLineLoad
                tmp.SetXMLValues(oNodeList(i))
                Me.Add(tmp)
            Next
        End If
    End Sub
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub
    ''' <summary>
    ''' Re-raises an item's event unchanged, so the sender is the ExtraLineLoad and the name looks
    ''' like "ExtraLineLoad.g". This lets listeners tell item edits from list changes such as
    ''' "ExtraLineLoadList.Add".
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub
    Protected Sub ExtraLineLoad_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub

End Class
