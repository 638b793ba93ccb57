' Builds lightweight objects from result XML. Position entries become sum-element objects, chosen
' by their Type and MainType children. Laying sections become SimpleLayingSection objects that
' hold SimpleHitElement items. Both simple classes can also load themselves from an XML node and
' write themselves back as XML strings, with the section nesting each element's output inside an
' ElementList tag. Sections can also be built from live ILayingSection objects by copying
' coordinates, length, direction and each element's range and type into a new list owned by the
' section.
Imports System.Xml
Imports SellaVia.XML
Imports HIT.Contract


Public Class HitSelectionObjectFactory
    Implements Contract.IHitSelectionObjectFactory

    ''' <summary>
    ''' Reports the runtime type name, so a derived factory reports its own name rather than this
    ''' class's.
    ''' </summary>
    Public ReadOnly Property Name As String Implements IHitObjectFactory.Name
        Get
            Return Me.GetType.Name
        End Get
    End Property

    ''' <summary>
    ''' Chooses the implementation from the node's children. A Type value containing "-HP" or "-SP"
    ''' is checked first, so Type "A-SP" with MainType "TA" gives Hit2SumElements. Otherwise
    ''' MainType "TA" gives TASumElements. A missing Type child or any other combination returns
    ''' Nothing.
    ''' </summary>
    Private Function CreateSumElements(ByVal xmlNode As XmlNode) As Contract.IHitSumElements Implements Contract.IHitSelectionObjectFactory.CreateSumElements
        If xmlNode IsNot Nothing Then
            Dim t As Xml.XmlNode = xmlNode.SelectSingleNode("Type")
            If t IsNot Nothing Then
                Dim elementType = SellaVia.XML.GetAttributes(Of String)(t, "value", "")
                If elementType.Contains("-HP") Or elementType.Contains("-SP") Then
                    Return New Hit2SumElements(xmlNode)
                End If

                If SellaVia.XML.GetAttributes(Of String)(xmlNode.SelectSingleNode("MainType"), "value", "") = "TA" Then
                    Return New TASumElements(xmlNode)
                End If
            End If


        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects Results/PositionsList under the given node and turns each child into a sum element.
    ''' Children the selector does not recognise are added as Nothing, so list entries can be
    ''' Nothing. A missing Results or PositionsList returns Nothing, while a Nothing node returns an
    ''' empty list.
    ''' </summary>
    Public Function CreatePosElementList(ByVal xmlNode As XmlNode) As System.Collections.Generic.List(Of Contract.IHitSumElements) Implements Contract.IHitSelectionObjectFactory.CreatePosElementList
        Dim liste As New List(Of Contract.IHitSumElements)
        If xmlNode IsNot Nothing Then
            Dim posNode As XmlNode
            posNode = xmlNode.SelectSingleNode("Results")
            If posNode Is Nothing Then Return Nothing
            posNode = posNode.SelectSingleNode("PositionsList")
            If posNode Is Nothing Then Return Nothing
            For i As Integer = 0 To posNode.ChildNodes.Count - 1
                Dim n As Contract.IHitSumElements = CreateSumElements(posNode.ChildNodes(i))
                liste.Add(n)
            Next
        End If
        Return liste
    End Function

    ''' <summary>
    ''' Reads Results/LayingSectionList and sets automatic as a side output. automatic stays
    ''' untouched when xmlNode is Nothing or has no Results child, and becomes True when
    ''' LayingSectionList is missing.
    ''' </summary>
    Public Function CreateLayingSectionList(ByVal xmlNode As XmlNode, ByRef automatic As Boolean) As System.Collections.Generic.List(Of Contract.ISimpleLayingSection) Implements Contract.IHitSelectionObjectFactory.CreateLayingSectionList
        Dim liste As New List(Of Contract.ISimpleLayingSection)
        If xmlNode IsNot Nothing Then
            Dim layingSectionNode As XmlNode
            layingSectionNode = xmlNode.SelectSingleNode("Results")
            If layingSectionNode Is Nothing Then Return liste
            layingSectionNode = layingSectionNode.SelectSingleNode("LayingSectionList")
            If layingSectionNode IsNot Nothing Then
                ' Indexing the node by name takes its Automatic child element, read with "true"
                ' passed as the fallback. The comparison is case-sensitive, so a value of "True"
                ' or "false" yields False.
                automatic = SellaVia.XML.GetAttributes(Of String)(layingSectionNode("Automatic"), "value", "true").Equals("true")
            Else
                automatic = True
            End If

            If layingSectionNode Is Nothing Then Return liste
            For i As Integer = 0 To layingSectionNode.ChildNodes.Count - 1
                ' Only LayingSection children become sections, which skips the Automatic child and
                ' any other siblings.
                If layingSectionNode.ChildNodes(i).Name.Equals("LayingSection") Then
                    Dim layingSection As New SimpleLayingSection(layingSectionNode.ChildNodes(i))
                    liste.Add(layingSection)
                End If
            Next
            layingSectionNode = xmlNode.SelectSingleNode("Results")
        End If
        Return liste
    End Function
End Class

<Serializable()>
Public Class SimpleLayingSection
    Implements ISimpleLayingSection

    Private m_direction As String
    Private m_start As PointF
    Private m_end As PointF
    Private m_length As Double
    Private m_elementList As New List(Of ISimpleHitElement)

    ''' <summary>
    ''' SetXMLValues ignores nodes not named LayingSection, leaving a section with zero points and
    ''' length, Nothing direction and an empty element list.
    ''' </summary>
    Public Sub New(ByVal xmlNode As XmlNode)
        SetXMLValues(xmlNode)
    End Sub

    ''' <summary>
    ''' Copies the source's values and wraps each of its elements in a new SimpleHitElement, so the
    ''' section owns its own element list.
    ''' </summary>
    Public Sub New(ByRef layingSection As ILayingSection)

        m_direction = layingSection.Direction
        m_start = layingSection.StartPoint
        m_end = layingSection.EndPoint
        m_length = layingSection.Length
        For i As Integer = 0 To layingSection.ElementList.Count - 1
            m_elementList.Add(New SimpleHitElement(layingSection.ElementList(i)))
        Next
    End Sub

    Public Property Direction As String Implements ISimpleLayingSection.Direction
        Get
            Return m_direction
        End Get
        Set(ByVal value As String)
            m_direction = value
        End Set
    End Property

    Public Property Start As PointF Implements ISimpleLayingSection.Start
        Get
            Return m_start
        End Get
        Set(ByVal value As PointF)
            m_start = value
        End Set
    End Property

    Public Property Ende As PointF Implements ISimpleLayingSection.Ende
        Get
            Return m_end
        End Get
        Set(ByVal value As PointF)
            m_end = value
        End Set
    End Property

    Public Property Length As Double Implements ISimpleLayingSection.Length
        Get
            Return m_length
        End Get
        Set(ByVal value As Double)
            m_length = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the internal list itself, so callers adding or removing items change this section.
    ''' </summary>
    Public ReadOnly Property ElementList As List(Of ISimpleHitElement) Implements ISimpleLayingSection.ElementList
        Get
            Return m_elementList
        End Get
    End Property

    ''' <summary>
    ''' Writes coordinates, upper-cased direction, length and each element's XML inside
    ''' LayingSection. Direction must not be Nothing, and every list item must be a SimpleHitElement
    ''' or the cast fails.
    ''' </summary>
    Public Function GetXMLValues() As String Implements ISimpleLayingSection.GetXMLValues
        Dim xmlString As New System.Text.StringBuilder

        xmlString.Append("<LayingSection>")

        xmlString.Append(ValueString("xStart", m_start.X.ToString))
        xmlString.Append(ValueString("yStart", m_start.Y.ToString))
        xmlString.Append(ValueString("xEnde", m_end.X.ToString))
        xmlString.Append(ValueString("yEnde", m_end.Y.ToString))
        xmlString.Append(ValueString("Direction", m_direction.ToUpper.ToString))
        xmlString.Append(ValueString("Length", m_length.ToString))

        xmlString.Append("<ElementList>")
        For i As Integer = 0 To m_elementList.Count - 1
            xmlString.Append(CType(m_elementList(i), SimpleHitElement).GetXMLValues)
        Next
        xmlString.Append("</ElementList>")

        xmlString.Append("</LayingSection>")

        Return xmlString.ToString
    End Function

    ''' <summary>
    ''' Appends to the existing element list without clearing it, so loading into an already filled
    ''' section accumulates elements. Missing value children are read with 0 or an empty string
    ''' passed as the fallback.
    ''' </summary>
    Public Sub SetXMLValues(xmlNode As XmlNode) Implements ISimpleLayingSection.SetXMLValues
        If xmlNode.Name.Equals("LayingSection") Then
            ' Assigning X and Y directly works because m_start is a field; through the Start
            ' property the change would land on a copy of the structure.
            m_start.X = SellaVia.XML.GetAttributes(Of Single)(xmlNode.Item("xStart"), "value", 0)
            m_start.Y = SellaVia.XML.GetAttributes(Of Single)(xmlNode.Item("yStart"), "value", 0)
            m_end.X = SellaVia.XML.GetAttributes(Of Single)(xmlNode.Item("xEnde"), "value", 0)
            m_end.Y = SellaVia.XML.GetAttributes(Of Single)(xmlNode.Item("yEnde"), "value", 0)

            m_direction = SellaVia.XML.GetAttributes(Of String)(xmlNode.Item("Direction"), "value", "")
            m_length = SellaVia.XML.GetAttributes(Of Double)(xmlNode.Item("Length"), "value", 0)

            Dim elementList As XmlNode = xmlNode.SelectSingleNode("ElementList")
            If elementList IsNot Nothing Then
                For i As Integer = 0 To elementList.ChildNodes.Count - 1
                    If elementList.ChildNodes(i).Name.Equals("Element") Then
                        m_elementList.Add(New SimpleHitElement(elementList.ChildNodes(i)))
                    End If
                Next
            End If
        End If
    End Sub

End Class

<Serializable()>
Public Class SimpleHitElement
    Implements ISimpleHitElement

    Private m_xStart As Double
    Private m_xEnd As Double
    Private m_type As String

    ''' <summary>
    ''' Nodes not named Element leave both positions at zero and Type as Nothing.
    ''' </summary>
    Public Sub New(ByVal xmlNode As XmlNode)

        SetXMLValues(xmlNode)
    End Sub

    ''' <summary>
    ''' Takes only the range and the wrapped element's Type, not the element itself.
    ''' </summary>
    Public Sub New(ByRef hitElement As Contract.ISelectableHitElement)

        m_xStart = hitElement.xStart
        m_xEnd = hitElement.xEnd
        m_type = hitElement.Element.Type
    End Sub

    Public Property xStart As Double Implements ISimpleHitElement.xStart
        Get
            Return m_xStart
        End Get
        Set(ByVal value As Double)
            m_xStart = value
        End Set
    End Property

    Public Property xEnd As Double Implements ISimpleHitElement.xEnd
        Get
            Return m_xEnd
        End Get
        Set(ByVal value As Double)
            m_xEnd = value
        End Set
    End Property

    Public Property Type As String Implements ISimpleHitElement.Type
        Get
            Return m_type
        End Get
        Set(ByVal value As String)
            m_type = value
        End Set
    End Property

    ''' <summary>
    ''' Type is written upper-cased, while SetXMLValues reads it back unchanged, so a round trip
    ''' turns "ab" into "AB". Type must not be Nothing.
    ''' </summary>
    Public Function GetXMLValues() As String Implements ISimpleHitElement.GetXMLValues
        Dim xmlString As New System.Text.StringBuilder
        xmlString.Append("<Element>")
        xmlString.Append(ValueString("xStart", m_xStart.ToString))
        xmlString.Append(ValueString("xEnd", m_xEnd.ToString))
        xmlString.Append(ValueString("Type", m_type.ToUpper.ToString))
        xmlString.Append("</Element>")
        Return xmlString.ToString
    End Function

    Public Sub SetXMLValues(xmlNode As XmlNode) Implements ISimpleHitElement.SetXMLValues
        If xmlNode.Name.Equals("Element") Then
            m_xStart = SellaVia.XML.GetAttributes(Of Double)(xmlNode.Item("xStart"), "value", 0)
            m_xEnd = SellaVia.XML.GetAttributes(Of Double)(xmlNode.Item("xEnd"), "value", 0)
            m_type = SellaVia.XML.GetAttributes(Of String)(xmlNode.Item("Type"), "value", "")
        End If
    End Sub
End Class
