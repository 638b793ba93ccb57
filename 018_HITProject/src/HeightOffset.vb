' Stores a height offset type and a width, raising PropertyChanged when either changes through its
' property, and reads and writes both as XML child elements. The OffsetType getter hides the
' stored value when ProgramProperties.HeightOffsetAllowed is False. Loading from XML writes the
' fields directly and raises no event.
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Data
Imports HIT.Contract

<Serializable()> Public Class HeightOffset
    Implements IModel
    Implements IDataXMLValues

#Region "事件"
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) _
Implements IModel.PropertyChanged
#End Region

#Region "私有字段"
    Private _offsetType As HeightOffsetType
    ''' <summary>
    ''' Defaults to 200 mm; SetXMLValues uses 200 as its fallback too.
    ''' </summary>
    Private _width As Linear = Linear.Create(200, Linear.mm)

#End Region

#Region "公共属性"
    Public Property OffsetType() As HeightOffsetType
        Get
            If HIT.Contract.ProgramProperties.HeightOffsetAllowed Then
                Return _offsetType
            Else
                ' Returns the enum's default value, not the stored one. GetXMLValues still writes
                ' the stored _offsetType.
                Return Nothing
            End If
        End Get
        Set(ByVal value As HeightOffsetType)
            If _offsetType <> value Then
                _offsetType = value
                OnPropertyChanged("OffsetType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property: offset(Linear.mm) reads the width in millimetres. The setter
    ''' compares in the given unit and stores through SetRoundedValue.
    ''' </summary>
    Default Public Property Width(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return _width.Value(unit)
        End Get
        Set(ByVal value As Double)
            If _width.Value(unit) <> value Then
                _width.SetRoundedValue(value, unit)
                OnPropertyChanged("Width")
            End If
        End Set
    End Property

#End Region

#Region "xml　正在使用"
    Public Overridable Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim xmlString As String = String.Empty
        xmlString &= SellaVia.XML.ValueString("OffsetType", _offsetType.ToString)
        ' Width is always written in millimetres with at most three decimals.
        xmlString &= SellaVia.XML.ValueString("Width", _width.Value(Linear.mm).ToString("0.###"))
        Return xmlString
    End Function


    Public Overridable Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) _
        Implements IDataXMLValues.SetXMLValues
        _offsetType = SellaVia.XML.ParseEnum(Of HeightOffsetType)(xmlNode.SelectSingleNode("OffsetType"), "value")
        ' The value 200 (mm) is passed as the default when reading Width.
        _width.Value(Linear.mm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("Width"), "value", 200)

    End Sub


#End Region

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

End Class
