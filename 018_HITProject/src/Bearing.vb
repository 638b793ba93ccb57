' Holds the components that make up one bearing, as chosen by HitBearingFactory.FillList from a
' design code and a geometry case, and re-raises each component's PropertyChanged event as its
' own. FillComponentList must run before SetXMLValues can load anything, because loading writes
' into components that already exist and never creates them. GetXMLValues and SetXMLValues visit
' every component in list order, writing or reading a single Bearing element. Each time the list
' is replaced, handlers are first unhooked from the old items and then hooked onto the new ones.
Imports System.ComponentModel
Imports SellaVia.Data
Imports SellaVia.Common
Imports SellaVia.XML

''' <summary>
''' Bearing 定义专用的几何参数、误差参数和设计参数。
'''Bearing设计理念，除了将Beering的各个组件定义为子类外
'''，后续有可能生成其他类型的支座，同样，其他类型的支座有可能指定用，这给未来的扩展带来了问题。
'''需要研究支座的扩展性问题，即产品有可能有多种设计方式，多种计算途径，所以需要一个泛型接口。
''' </summary>
<Serializable()> _
Public Class Bearing
    Implements IDataXMLValues
    Implements SellaVia.Common.IModel

#Region "私有字段"

    ''' <summary>
    ''' Stays Nothing until FillComponentList gets a non-empty design code and geometry case. Its
    ''' order is the ascending Range order kept by the factory.
    ''' </summary>
    Private _Components As CloneList(Of IBearingData)

#End Region

#Region "公共属性"
    '可以利用IBearingDataIDataXMLValues的GetXMLValues和SetXMLValues方法实现
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public ReadOnly Property Components As List(Of IBearingData)
        Get
            ' Returns the field itself, so changes made through this property change the bearing's
            ' list. Items added this way get no PropertyChanged handler.
            Return Me._Components
        End Get
    End Property

#End Region

#Region "方法"
    ''' <summary>
    '''根据设计类型及几何工况 （也许还有其他的指标？）,调用DDS数据库获取工况所对应的组件数目及名称，然后填充Bearing的主体组件对象。
    ''' </summary>
    Public Sub FillComponentList(ByVal designCode As String, ByVal geometryCase As String)
        ' Unhooks the old items first, so that discarded components can no longer raise events
        ' through this bearing.
        If _Components IsNot Nothing Then
            For i As Integer = 0 To _Components.Count - 1
                If TypeOf (Me._Components(i)) Is SellaVia.Common.IModel Then
                    RemoveHandler DirectCast(Me._Components(i), SellaVia.Common.IModel).PropertyChanged, AddressOf Bearing_PropertyChanged

                End If
            Next
            _Components.Clear()
            _Components = Nothing
        End If
        ' FillList returns Nothing when either string is empty, which leaves the bearing with no
        ' list.
        _Components = HitBearingFactory.FillList(designCode, geometryCase)
        If _Components IsNot Nothing Then
            ' FillList hands back the factory's shared instances, so the list goes through Clone
            ' before handlers are hooked onto its items.
            _Components = _Components.Clone
            For i As Integer = 0 To _Components.Count - 1
                If TypeOf (Me._Components(i)) Is SellaVia.Common.IModel Then
                    AddHandler DirectCast(Me._Components(i), SellaVia.Common.IModel).PropertyChanged, AddressOf Bearing_PropertyChanged

                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' 浅克隆类List(Of IBearingData) ,主要用于显示，不能用于计算。
    ''' </summary>
    Public Function GetComponent(Of T)() As IBearingData
        If Me._Components Is Nothing Then
            Return Nothing
        End If
        ' Linear scan that returns the first item whose runtime type is T. It returns Nothing if
        ' the list is Nothing or nothing matches.
        For i As Integer = 0 To Me._Components.Count - 1
            If TypeOf (Me._Components(i)) Is T Then
                Return Me._Components.Item(i)
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' 浅克隆类List(Of IBearingData) ,主要用于显示，不能用于计算。
    ''' </summary>
    Public Function GetComponentObject(Of T As IBearingData)() As T

        ' Gives the same first match as GetComponent, typed as T, or Nothing.
        Return GetComponent(Of T)()

    End Function

#End Region

#Region "系统函数"
    Private Sub Bearing_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' Passes the original sender on, so listeners on the bearing see the component that
        ' changed, not the bearing.
        OnPropertyChanged(sender, e)
    End Sub

    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)

    End Sub

#End Region

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements IModel.PropertyChanged

#Region "IData"


    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim gString As String = String.Empty


        gString = gString & "<Bearing>"
        ' With no list an empty Bearing element is written, and every component must implement
        ' IDataXMLValues for the DirectCast to succeed.
        If Me._Components IsNot Nothing Then
            For i As Integer = 0 To Me._Components.Count - 1
                ' Component fragments follow list order, which is the factory's Range order.
                gString = gString & DirectCast(Me._Components(i), IDataXMLValues).GetXMLValues
            Next
        End If
        gString = gString & "</Bearing>"


        Return gString

    End Function

    Public Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        If xmlNode Is Nothing Then Exit Sub
        Dim Bearingnode As System.Xml.XmlNode = xmlNode.SelectSingleNode("Bearing")
        If Me._Components IsNot Nothing Then
            For i As Integer = 0 To Me._Components.Count - 1
                If TypeOf (Me._Components(i)) Is SellaVia.Common.IModel Then
                    RemoveHandler DirectCast(Me._Components(i), SellaVia.Common.IModel).PropertyChanged, AddressOf Bearing_PropertyChanged

                End If
            Next
        End If
        ' Handlers are moved to the cloned list even when the XML has no Bearing element.
        If Me._Components IsNot Nothing Then Me._Components = Me._Components.Clone

        If Me._Components IsNot Nothing Then
            For i As Integer = 0 To Me._Components.Count - 1
                If TypeOf (Me._Components(i)) Is SellaVia.Common.IModel Then
                    AddHandler DirectCast(Me._Components(i), SellaVia.Common.IModel).PropertyChanged, AddressOf Bearing_PropertyChanged

                End If
            Next
        End If
        ' Every component receives the same Bearing node and picks out its own children; for
        ' example, HeightOffset reads Bearing/OffsetType and Bearing/Width.
        If Bearingnode Is Nothing Then Exit Sub

        If Me._Components IsNot Nothing Then
            For i As Integer = 0 To Me._Components.Count - 1
                DirectCast((Me._Components(i)), IDataXMLValues).SetXMLValues(Bearingnode)
            Next
        End If
    End Sub

#End Region



End Class
