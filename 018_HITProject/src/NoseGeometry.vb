Imports SellaVia
Imports SellaVia.Measurement
Imports SellaVia.XML
Imports SellaVia.Common
Imports System.ComponentModel

''' <summary>
''' Holds the three nose lengths nh, nt and nb. XML, change events and dictionary snapshots
''' cover all three.
''' </summary>
<Serializable()>
<HitGeometry(3, "All", "SWE, SWE HIT2, SWE EC2 HIT2")>
Public Class NoseGeometry
    Implements SellaVia.Common.IModel
    Implements HIT.Project.IGeoData

#Region "Fields"
    ''' <summary>
    ''' The defaults 0, 20 mm and 40 mm match the fallbacks in SetXMLValues, so change both
    ''' together.
    ''' </summary>
    Private _nh As Linear = Linear.Create(0)
    ''' <summary>
    ''' negative means in 
    ''' </summary>
    Private _nt As Linear = Linear.Create(20, Linear.mm)
    ''' <summary>
    ''' negative means in 
    ''' </summary>
    Private _nb As Linear = Linear.Create(40, Linear.mm)

#End Region

#Region "Propeties"

    ''' <summary>Gets or sets the width of the strip
    ''' </summary>
    <System.Runtime.CompilerServices.IndexerName("nh")>
    Default Public Property nh(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me._nh.Value(unit)
        End Get
        Set(ByVal value As Double)
            ' Unchanged values return early, so PropertyChanged fires only on a real change.
            If Me._nh.Value(unit) = value Then Return
            Me._nh.Value(unit) = value
            Me.OnPropertyChanged("nh")
        End Set
    End Property

    ''' <summary>Gets or sets the width of the strip
    ''' </summary>
    Public Property nt(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me._nt.Value(unit)
        End Get
        Set(ByVal value As Double)
            If Me._nt.Value(unit) = value Then Return
            Me._nt.Value(unit) = value
            Me.OnPropertyChanged("nt")
        End Set
    End Property

    ''' <summary>Gets or sets the width of the hole
    ''' </summary>
    Public Property nb(ByVal unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return Me._nb.Value(unit)
        End Get
        Set(ByVal value As Double)
            If Me._nb.Value(unit) = value Then Return
            Me._nb.Value(unit) = value
            Me.OnPropertyChanged("nb")
        End Set
    End Property


#End Region


#Region "Import/Export"
    ''' <summary>
    ''' Export der Variante in XML
    ''' </summary>
    Public Function GetXMLValues() As String Implements IGeoData.GetXMLValues


        ' Values are written in mm with one decimal inside a Nose element, which SetXMLValues
        ' looks for below the node it is given.
        Return String.Empty & "<Nose>" &
                ValueString("nh", Me._nh.Value(Linear.mm).ToString("0.#")) &
                ValueString("nt", Me._nt.Value(Linear.mm).ToString("0.#")) &
                ValueString("nb", Me._nb.Value(Linear.mm).ToString("0.#")) &
                "</Nose>"

    End Function

    ''' <summary>
    ''' Setzen der Variante durch XML
    ''' </summary>
    Public Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements IGeoData.SetXMLValues

        ' The node passed in must be the parent of Nose, as written by GetXMLValues.
        xmlNode = xmlNode.SelectSingleNode("Nose")

        ' Without a Nose child, all three fields keep their current values rather than
        ' resetting.
        If xmlNode Is Nothing Then Return

        ' A missing nh, nt or nb element reads as 0, 20 or 40 mm.
        Me._nh.Value(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("nh"), "value", 0)
        Me._nt.Value(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("nt"), "value", 20)
        Me._nb.Value(Linear.mm) = GetAttributes(Of Double)(xmlNode.SelectSingleNode("nb"), "value", 40)



    End Sub

#End Region

#Region "NotifyPropertyChange"
    ''' <summary>
    ''' Wird in es sich ändern kann dieses Ereigniss ausgelöst werden
    ''' Dies wird von Entities verwendet, wenn diese sich in andere ändert
    ''' die so in einem Dictionary wieder gefunden werden
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal info As String)
        ' The event name carries the runtime type name, for example "NoseGeometry.nh". A
        ' subclass reports its own name.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType().Name, info)))
    End Sub
#End Region

#Region "Intefrace Implementation"
    ''' <summary>
    ''' Kopiert alle Werte in das Dictionary
    ''' </summary>
    Public Sub getValues(ByRef dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.getValues

        ' Keys use the runtime type's full name. Old entries are removed because
        ' IDictionary.Add throws on a duplicate key.
        If (dictionary.Contains((Me.GetType().ToString() & "._nh"))) Then
            dictionary.Remove((Me.GetType().ToString() & "._nh"))
        End If

        If (dictionary.Contains((Me.GetType().ToString() & "._nb"))) Then
            dictionary.Remove((Me.GetType().ToString() & "._nb"))
        End If

        If (dictionary.Contains((Me.GetType().ToString() & "._nt"))) Then
            dictionary.Remove((Me.GetType().ToString() & "._nt"))
        End If

        dictionary.Add(Me.GetType().ToString() & "._nh", Me._nh.Clone)
        dictionary.Add(Me.GetType().ToString() & "._nb", Me._nb.Clone)
        dictionary.Add(Me.GetType().ToString() & "._nt", Me._nt.Clone)

    End Sub

    ''' <summary>
    ''' Setzt alle Werte aus dem Dictionary
    ''' </summary>
    Public Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.setValues

        ' Missing keys leave the field as it is. Fields are set directly, so no
        ' PropertyChanged is raised.
        If (dictionary.Contains(Me.GetType().ToString() & "._nh")) Then Me._nh = CType(dictionary(Me.GetType().ToString() & "._nh"), Linear)
        If (dictionary.Contains(Me.GetType().ToString() & "._nb")) Then Me._nb = CType(dictionary(Me.GetType().ToString() & "._nb"), Linear)
        If (dictionary.Contains(Me.GetType().ToString() & "._nt")) Then Me._nt = CType(dictionary(Me.GetType().ToString() & "._nt"), Linear)

    End Sub
#End Region

End Class
