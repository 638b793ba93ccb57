' Holds flags selecting the usable elements plus a cutting-waste option, reports edits through
' PropertyChanged and round-trips its values as XML. Each setter raises PropertyChanged only when
' the value really changes. The event names the property as "TypeName.Property", for example
' "UsableElements.Elements50cm". GetXMLValues writes one UsableElements element with a child per
' property. SetXMLValues reads the values back from a UsableElements child of the node it is
' given.
Imports System.ComponentModel
Imports System.Text
Imports System.Xml

<Serializable>
Public Class UsableElements
    Implements SellaVia.Data.IDataXMLValues
    Implements SellaVia.Common.IModel


    Public Event PropertyChanged As PropertyChangedEventHandler Implements SellaVia.Common.IModel.PropertyChanged

    Public Sub New()

    End Sub
    ''' <summary>
    ''' All four element flags start True. CustomFitAtLoggiaSides starts False, and the cutting
    ''' option starts at CustomFit.
    ''' </summary>
    Private _Elements100cm As Boolean = True
    Property Elements100cm As Boolean
        Get
            Return _Elements100cm
        End Get
        Set(value As Boolean)
            If _Elements100cm <> value Then
                _Elements100cm = value
                OnPropertyChanged(NameOf(Elements100cm))
            End If
        End Set
    End Property


    Private _Elements50cm As Boolean = True

    Property Elements50cm As Boolean
        Get
            Return _Elements50cm
        End Get
        Set(value As Boolean)
            If _Elements50cm <> value Then
                _Elements50cm = value
                OnPropertyChanged(NameOf(Elements50cm))
            End If
        End Set
    End Property

    Private _Elements25cm As Boolean = True
    ''' <summary>
    ''' 25cm width
    ''' </summary>
    Property Elements25cm As Boolean
        Get
            Return _Elements25cm
        End Get
        Set(value As Boolean)
            If _Elements25cm <> value Then
                _Elements25cm = value
                OnPropertyChanged(NameOf(Elements25cm))
            End If
        End Set
    End Property
    Private _ElementsInfills As Boolean = True
    Property ElementsInfills As Boolean
        Get
            Return _ElementsInfills
        End Get
        Set(value As Boolean)
            If _ElementsInfills <> value Then
                _ElementsInfills = value
                OnPropertyChanged(NameOf(ElementsInfills))
            End If
        End Set
    End Property
    Private _CustomFitAtLoggiaSides As Boolean = False


    Property CustomFitAtLoggiaSides As Boolean
        Get
            Return _CustomFitAtLoggiaSides
        End Get
        Set(value As Boolean)
            If _CustomFitAtLoggiaSides <> value Then
                _CustomFitAtLoggiaSides = value
                OnPropertyChanged(NameOf(CustomFitAtLoggiaSides))
            End If
        End Set
    End Property


    ''' <summary>
    ''' Can be delete
    ''' </summary>
    <Obsolete>
    Private m_case3HIT1Preselection As HIT.Contract.ECase3HIT1Preselection = HIT.Contract.ECase3HIT1Preselection.Undefined

    <Obsolete>
    Public Property Case3HIT1Preselection As HIT.Contract.ECase3HIT1Preselection
        Get
            Return Me.m_case3HIT1Preselection
        End Get
        Set
            ' Compares through the getter, so, as with the other setters, an unchanged value
            ' raises no event.
            If Case3HIT1Preselection <> Value Then
                Me.m_case3HIT1Preselection = Value
                OnPropertyChanged(NameOf(Case3HIT1Preselection))
            End If
        End Set
    End Property


    Private _ElementsCuttingWasteOptimization As EElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit

    Public Property ElementsCuttingWasteOptimization As EElementsCuttingWasteOptimization
        Get
            Return _ElementsCuttingWasteOptimization
        End Get
        Set(ByVal value As EElementsCuttingWasteOptimization)
            If _ElementsCuttingWasteOptimization <> value Then
                _ElementsCuttingWasteOptimization = value
                OnPropertyChanged(NameOf(ElementsCuttingWasteOptimization))
            End If
        End Set
    End Property


    ''' <summary>
    ''' The obsolete Case3HIT1Preselection is written too, so the output keeps the same set of child
    ''' elements. Booleans and enums are written with ToString.
    ''' </summary>
    Public Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues

        Dim xml As New StringBuilder

        xml.Append("<UsableElements>")
        xml.Append(SellaVia.XML.ValueString(NameOf(Elements100cm), _Elements100cm.ToString))
        xml.Append(SellaVia.XML.ValueString(NameOf(Elements50cm), _Elements50cm.ToString))
        xml.Append(SellaVia.XML.ValueString(NameOf(Elements25cm), _Elements25cm.ToString))
        xml.Append(SellaVia.XML.ValueString(NameOf(ElementsInfills), _ElementsInfills.ToString))
        xml.Append(SellaVia.XML.ValueString(NameOf(CustomFitAtLoggiaSides), _CustomFitAtLoggiaSides.ToString))
        xml.Append(SellaVia.XML.ValueString(NameOf(Case3HIT1Preselection), Case3HIT1Preselection.ToString))
        xml.Append(SellaVia.XML.ValueString(NameOf(ElementsCuttingWasteOptimization), ElementsCuttingWasteOptimization.ToString))
        xml.Append("</UsableElements>")

        Return xml.ToString
    End Function

    ''' <summary>
    ''' Expects the parent of the UsableElements element, not that element itself. A null node, or
    ''' one with no UsableElements child, leaves every value unchanged.
    ''' </summary>
    Public Sub SetXMLValues(node As XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        If node IsNot Nothing Then
            Dim nodeUsableElements = node.SelectSingleNode("UsableElements")

            If nodeUsableElements IsNot Nothing Then
                ' The four width and infill flags are assigned to their fields directly, so
                ' loading them raises no PropertyChanged. The last three values go through their
                ' setters and raise it when a value differs. The last argument here is True for
                ' Elements100cm but False for the other three flags, although all four fields
                ' initialize to True.
                _Elements100cm = SellaVia.XML.GetAttributes(nodeUsableElements.SelectSingleNode(NameOf(Elements100cm)), "value", True)
                _Elements50cm = SellaVia.XML.GetAttributes(nodeUsableElements.SelectSingleNode(NameOf(Elements50cm)), "value", False)
                _Elements25cm = SellaVia.XML.GetAttributes(nodeUsableElements.SelectSingleNode(NameOf(Elements25cm)), "value", False)
                _ElementsInfills = SellaVia.XML.GetAttributes(nodeUsableElements.SelectSingleNode(NameOf(ElementsInfills)), "value", False)
                CustomFitAtLoggiaSides = SellaVia.XML.GetAttributes(nodeUsableElements.SelectSingleNode(NameOf(CustomFitAtLoggiaSides)), "value", False)
                Case3HIT1Preselection = SellaVia.XML.ParseEnum(nodeUsableElements.SelectSingleNode(NameOf(Case3HIT1Preselection)), "value", Case3HIT1Preselection)
                ' The current value is passed as the last argument to ParseEnum.
                ElementsCuttingWasteOptimization = SellaVia.XML.ParseEnum(nodeUsableElements.SelectSingleNode(NameOf(ElementsCuttingWasteOptimization)), "value", ElementsCuttingWasteOptimization)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Prefixes the runtime type name, so handlers comparing against a bare property name will not
    ''' match. A derived class produces its own prefix.
    ''' </summary>
    Protected Sub OnPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs($"{Me.GetType.Name}.{info}"))
    End Sub
End Class
