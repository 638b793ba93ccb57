' Describes one HT element part with a margin length and an integer number. The margin can be read
' or set in any linear unit and is stored and serialized in millimetres. Setters raise
' PropertyChanged only on a real change, which HTElementPartList relays upward.
Imports System.Text
Imports System.Xml
Imports System.ComponentModel
Imports HIT.Project.Contracts
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement

<Serializable>
Public Class HTElementPart
    Implements IDataXMLValues
    Implements IModel
    Implements IHTElementPart

    Public Property Margin(unit As MeasurementUnit(Of Linear)) As Double Implements IHTElementPart.Margin
        Get
            Return _margin.Value(unit)
        End Get
        Set(value As Double)
            ' Compares in the caller's unit, so setting the same length in another unit raises no
            ' event.
            If _margin.Value(unit) <> value Then
                _margin.Value(unit) = value
                OnPropertyChanged("Margin")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts at 0 mm, which is also what a fresh part writes to XML.
    ''' </summary>
    Private _margin As Linear = Linear.Create(0, Linear.mm)

    Public Property No As Integer Implements IHTElementPart.No
        Get
            Return _no
        End Get
        Set(value As Integer)
            If _no <> value Then
                _no = value
                OnPropertyChanged("No")
            End If
        End Set
    End Property
    Private _no As Integer = 0

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Overloads Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
    End Sub

    Public Sub SetXMLValues(ByVal xmlNode As XmlNode) Implements IDataXMLValues.SetXMLValues
        If xmlNode Is Nothing Then Return
        ' Reads from the given node itself, which is the <HTElementPart> element, not from a
        ' parent; fields are set directly, so no events are raised.
        Me._margin.Value(Linear.mm) = XML.GetAttributes(xmlNode.SelectSingleNode("Margin"), "value", 0.0)
        Me._no = XML.GetAttributes(xmlNode.SelectSingleNode("No"), "value", 0)
    End Sub

    Public Function GetXMLValues() As String Implements IDataXMLValues.GetXMLValues
        Dim xmlBuilder As New StringBuilder
        xmlBuilder.Append("<HTElementPart>")
        ' "0.#" keeps one decimal, e.g. 12.34 mm is written as "12.3".
        xmlBuilder.Append(XML.ValueString("Margin", _margin.Value(Linear.mm).ToString("0.#")))
        xmlBuilder.Append(XML.ValueString("No", _no.ToString))
        xmlBuilder.Append("</HTElementPart>")
        Return xmlBuilder.ToString
    End Function

End Class
