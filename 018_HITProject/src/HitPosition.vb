' Represents one HIT position: a StructurePosition that owns its general statements, geometry,
' bearing, loads, special elements and results, and writes all of them into one flat XML fragment
' of value elements. Loading reads the position's own fields first, then GeneralStatements and
' Geometry. That order matters because Bearing and Loads rebuild their component lists from the
' design code and geometry case before their own values are read. Change events from the
' sub-models are relayed unchanged, and a change of design code or geometry case first refills the
' dependent component lists. The shared IsSetXMLValues flag marks that a load is in progress.
Imports SellaVia.XML
Imports SellaVia.Common
Imports SellaVia.Data
Imports HIT.Services
Imports FentaVan.Extensions
Imports System.ComponentModel
Imports HIT.Contract
Imports SellaVia.UserInfo

''' <summary>
''' The sub-model fields are only assigned by their initialisers, so the handlers attached in the
''' constructor stay on the same objects.
''' </summary>
<Serializable()> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class HitPosition
    Inherits StructurePosition
    Implements IModel
    Implements IDataXMLValues
    Implements INotifyPropertyChanged
    Implements IPosition

#Region "Class Property"
    Private _Count As Integer = 1
    Private _Comment As String = String.Empty
    Private _GeneralStatements As New GeneralStatements
    Private _Geometry As New Geomentry
    Private _Bearing As New Bearing
    Private _Loads As New Loads
    Private _Results As New Results
    Private _SpecialElements As New HITSpecialElements
#End Region

#Region "Interface"
    ''' <summary>
    ''' Shadows hides the base class event, so code that subscribes through a StructurePosition
    ''' reference attaches to a different event from the one raised here.
    ''' </summary>
    Public Shadows Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Name is only an alias for the base Text property.
    ''' </summary>
    Public Shadows Property Name() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property
    Private ReadOnly Property GeneralStatements1 As IGeneralStatements Implements IPosition.GeneralStatements
        Get
            Return _GeneralStatements
        End Get
    End Property
    Private ReadOnly Property Name1 As String Implements IPosition.Name
        Get
            Return Name
        End Get
    End Property
#End Region


    ''' <summary>
    ''' 该位置My HIt模型的数量
    ''' </summary>
    Public Property Count() As Integer
        Get
            Return _Count
        End Get
        Set(ByVal value As Integer)
            If _Count <> value Then
                _Count = value
                OnPropertyChanged("Count")
            End If
        End Set
    End Property

    ''' <summary>
    ''' 备注
    ''' </summary>
    Public Property Comment() As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            If _Comment <> value Then
                _Comment = value
                OnPropertyChanged("Comment")
            End If
        End Set
    End Property

    ''' <summary>
    ''' 模型设计一般描述
    ''' </summary>
    Public ReadOnly Property GeneralStatements() As GeneralStatements
        Get
            Return _GeneralStatements
        End Get
    End Property

    ''' <summary>
    ''' 墙体布置图
    ''' </summary>
    Public ReadOnly Property Geometry() As Geomentry
        Get
            Return _Geometry
        End Get
    End Property

    ''' <summary>
    ''' 模型荷载定义
    ''' </summary>
    Public ReadOnly Property Loads() As Loads
        Get
            Return _Loads
        End Get
    End Property

    ''' <summary>
    ''' 水平抗震验算参数
    ''' </summary>
    Public ReadOnly Property Bearing() As Bearing
        Get
            Return _Bearing
        End Get
    End Property

    ''' <summary>
    ''' 计算
    ''' </summary>
    Public ReadOnly Property SpecialElements() As HITSpecialElements
        Get
            Return _SpecialElements
        End Get
    End Property

    ''' <summary>
    ''' 计算结果
    ''' </summary>
    Public ReadOnly Property Results() As Results
        Get
            Return _Results
        End Get
    End Property


    ''' <summary>
    ''' Produces output such as &lt;Count value="1" /&gt;. The value is inserted as given, which is
    ''' why GetXMLValues passes the text fields through RemoveNotAllowXMLChars first.
    ''' </summary>
    Public Shared Function XMLValueString(ByVal key As String, ByVal value As String) As String
        Return String.Format("<{0} value=""{1}"" />", key, value)
    End Function

    Private Function GetXMLValues1() As String Implements IDataXMLValues.GetXMLValues
        Return GetXMLValues()
    End Function
    Public Overrides Function GetXMLValues() As String
        Dim xmlString As String = String.Empty
        ' This class's own fields are read back by element name, so their position in the fragment
        ' does not matter for loading.
        xmlString &= XMLValueString("Position", SellaVia.XML.RemoveNotAllowXMLChars(Me.Position))
        xmlString &= XMLValueString("Comment", SellaVia.XML.RemoveNotAllowXMLChars(_Comment))
        xmlString &= XMLValueString("Count", _Count.ToString())
        xmlString &= _GeneralStatements.GetXMLValues()
        xmlString &= _Geometry.GetXMLValues()
        xmlString &= _Bearing.GetXMLValues()
        xmlString &= _SpecialElements.GetXMLValues()
        xmlString &= _Loads.GetXMLValues()
        xmlString &= _Results.GetXMLValues()
        Return xmlString
    End Function

    ''' <summary>
    ''' The flag is shared by every instance, so it signals that some position is loading, not which
    ''' one.
    ''' </summary>
    Friend Shared IsSetXMLValues As Boolean = False

    Private Sub SetXMLValues1(ByVal xmlNode As System.Xml.XmlNode) Implements IDataXMLValues.SetXMLValues
        Call SetXMLValues(xmlNode)
    End Sub
    ''' <summary>
    ''' NonSerialized leaves this field Nothing after deserialisation, which is why SetXMLValues
    ''' recreates the factory before using it.
    ''' </summary>
    <NonSerialized()> _
    Private m_UserFactory As New UserFactory
    Public Overrides Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode)
        If xmlNode Is Nothing Then Exit Sub
        Try
            ' The flag is reset in Finally, so it is cleared even when a sub-model throws and the
            ' exception is rethrown.
            IsSetXMLValues = True
            MyBase.Position = SellaVia.XML.GetAttributes(xmlNode.SelectSingleNode("Position"), "value", "Pos")
            _Comment = SellaVia.XML.GetAttributes(xmlNode.SelectSingleNode("Comment"), "value", "-/-")
            _Count = SellaVia.XML.GetAttributes(xmlNode.SelectSingleNode("Count"), "value", 1)
            ' A user is rebuilt only in server mode and only when the node has a User child. The
            ' new user then reads its values from the whole position node, not from that child.
            If ProgramProperties.ProgramMode = EProgramMode.Server AndAlso Not xmlNode.SelectSingleNode("User") Is Nothing Then
                If m_UserFactory Is Nothing Then m_UserFactory = New UserFactory
                MyBase.User = m_UserFactory.CreateNewUser()
                DirectCast(MyBase.User, IDataXMLValues).SetXMLValues(xmlNode)
            End If
            ' GeneralStatements and Geometry must be loaded before Bearing and Loads, because
            ' those two rebuild their component lists from DesignCode and GeometryCase before
            ' their own values are applied.
            _GeneralStatements.SetXMLValues(xmlNode)
            _Geometry.SetXMLValues(xmlNode)
            _Bearing.FillComponentList(_GeneralStatements.DesignCode, _Geometry.GeometryCase)
            _Bearing.SetXMLValues(xmlNode)
            _SpecialElements.SetXMLValues(xmlNode)
            _Loads.FillComponentList(_GeneralStatements.DesignCode, _Geometry.GeometryCase)
            _Loads.SetXMLValues(xmlNode)
            _Results.SetXMLValues(xmlNode)
        Catch ex As Exception
            Throw
        Finally
            IsSetXMLValues = False
        End Try
    End Sub

    ''' <summary>
    ''' Status is taken from the Results object, so it follows whatever state that object holds.
    ''' </summary>
    Public Overrides ReadOnly Property Status() As PositionStatus
        Get
            Return Me.Results.Status
        End Get
    End Property

    ''' <summary>
    ''' Results is not subscribed, so its changes are not relayed through this position.
    ''' </summary>
    Public Sub New()
        AddHandler DirectCast(_GeneralStatements, INotifyPropertyChanged).PropertyChanged, AddressOf HITPosition_PropertyChanged
        AddHandler DirectCast(_Geometry, INotifyPropertyChanged).PropertyChanged, AddressOf HITPosition_PropertyChanged
        AddHandler DirectCast(_Bearing, INotifyPropertyChanged).PropertyChanged, AddressOf HITPosition_PropertyChanged
        AddHandler DirectCast(_Loads, INotifyPropertyChanged).PropertyChanged, AddressOf HITPosition_PropertyChanged
        AddHandler DirectCast(_SpecialElements, INotifyPropertyChanged).PropertyChanged, AddressOf HITPosition_PropertyChanged
    End Sub
    Private Sub FillComponentLists()
        ' GeneralStatements is refreshed first and Geometry next, because Bearing and Loads take
        ' the design code and geometry case those two supply.
        _GeneralStatements.FillComponentList(_GeneralStatements.DesignCode, _Geometry.GeometryCase)
        _Geometry.FillComponentList(_GeneralStatements.DesignCode)
        _Bearing.FillComponentList(_GeneralStatements.DesignCode, _Geometry.GeometryCase)
        _Loads.FillComponentList(_GeneralStatements.DesignCode, _Geometry.GeometryCase)
    End Sub

    Private Sub HITPosition_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Select Case e.PropertyName
            ' These names must exactly match the child's "<type name>.<property>" strings,
            ' including the Geomentry spelling. Any other name is only relayed.
            Case "GeneralStatements.DesignCode", "Geomentry.GeometryCase"
                FillComponentLists()
        End Select
        ' The original sender and arguments are passed on, so listeners see the child as sender
        ' and the child's property name, not a HitPosition-prefixed one.
        OnPropertyChanged(sender, e)
    End Sub

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Private Function Clone1() As IPosition Implements IPosition.Clone
        ' This relies on the inherited Clone returning an object that implements IPosition.
        ' Otherwise CType throws InvalidCastException.
        Return CType(Me.Clone(), IPosition)
    End Function
End Class
