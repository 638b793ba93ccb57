' Holds a section value, a point load (maxVed) and two point moments (maxMed, minMed) as one load
' component, which the factory offers for geometry case Case1_3 and the listed design codes. Load
' values live in unit-aware measurement objects and are read or written through a unit argument.
' Setters raise PropertyChanged, using shared argument objects, only when the value changes. The
' XML methods write and read the four values as children of the Loads element, and getValues and
' setValues copy them to and from a dictionary without raising events.
Imports System.ComponentModel

''' <summary>
''' Range 0 sorts this class ahead of the Range 3 safety-factor classes. The design-code text is a
''' comma list with no "All", so only exact names match.
''' </summary>
<Serializable>
<HitLoadAttribute(0, "Case1_3", "DIN 1045-1 HIT2, SIA 262 HIT2, CZ HIT2, CZ EC2 HIT2, BEL HIT2, BS HIT2, SWE HIT2, SWE EC2 HIT2" &
                         ", EC2 CZ HIT2, PL HIT2, NL HIT2, A HIT2, ETA HIT2, US HIT2")>
Public NotInheritable Class LoadsSc
    Implements ILoadData
    Implements SellaVia.Common.IModel

#Region "Fields"
    ''' <summary>
    ''' Assigning Nothing gives the enum its zero value.
    ''' </summary>
    Private m_section As HIT.Contract.Sc.EScSection = Nothing
    ''' <summary>
    ''' Each object is created once and then changed through Value; setValues can replace it with
    ''' one taken from a dictionary.
    ''' </summary>
    Private m_maxVed As SellaVia.Measurement.Pointload = SellaVia.Measurement.Pointload.Create
    Private m_maxMed As SellaVia.Measurement.PointMoment = SellaVia.Measurement.PointMoment.Create
    Private m_minMed As SellaVia.Measurement.PointMoment = SellaVia.Measurement.PointMoment.Create
#End Region

#Region "Argument"
    ''' <summary>
    ''' These property names carry no type prefix, unlike the names PartialSafetyFactor raises.
    ''' </summary>
    Public Shared ReadOnly m_sectionArgs As New PropertyChangedEventArgs("Section")
    Public Shared ReadOnly m_maxVedArgs As New PropertyChangedEventArgs("maxVed")
    Public Shared ReadOnly m_maxMedArgs As New PropertyChangedEventArgs("maxMed")
    Public Shared ReadOnly m_minMedArgs As New PropertyChangedEventArgs("minMed")
#End Region

#Region "Properties"
    Public Property Section As HIT.Contract.Sc.EScSection
        Get
            Return m_section
        End Get
        Set(ByVal value As HIT.Contract.Sc.EScSection)
            If m_section <> value Then
                m_section = value
                Call firePropertyChangedEvent(m_sectionArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is the default indexed property, so component(unit) reads or writes maxVed. The change
    ''' test compares values in the caller's unit, and maxMed and minMed follow the same pattern.
    ''' </summary>
    Default Public Property maxVed(ByVal unit As SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Pointload)) As Double
        Get
            Return m_maxVed.Value(unit)
        End Get
        Set(ByVal value As Double)
            If m_maxVed.Value(unit) <> value Then
                m_maxVed.Value(unit) = value
                Call firePropertyChangedEvent(m_maxVedArgs)
            End If
        End Set
    End Property
    Public Property maxMed(ByVal unit As SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.PointMoment)) As Double
        Get
            Return m_maxMed.Value(unit)
        End Get
        Set(ByVal value As Double)
            If m_maxMed.Value(unit) <> value Then
                m_maxMed.Value(unit) = value
                Call firePropertyChangedEvent(m_maxMedArgs)
            End If
        End Set
    End Property
    Public Property minMed(ByVal unit As SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.PointMoment)) As Double
        Get
            Return m_minMed.Value(unit)
        End Get
        Set(ByVal value As Double)
            If m_minMed.Value(unit) <> value Then
                m_minMed.Value(unit) = value
                Call firePropertyChangedEvent(m_minMedArgs)
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The four elements have no wrapper of their own and sit directly inside Loads. The force is
    ''' written in N and the moments in kNm, with up to five decimals, so 12.3456789 becomes
    ''' 12.34568.
    ''' </summary>
    Public Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues
        Dim xmlStr As String = String.Empty
        xmlStr += SellaVia.XML.ValueString("Section", Me.Section.ToString)
        xmlStr += SellaVia.XML.ValueString("maxVed", Me.maxVed(SellaVia.Measurement.Pointload.N).ToString("0.#####"))
        xmlStr += SellaVia.XML.ValueString("maxMed", Me.maxMed(SellaVia.Measurement.PointMoment.kNm).ToString("0.#####"))
        xmlStr += SellaVia.XML.ValueString("minMed", Me.minMed(SellaVia.Measurement.PointMoment.kNm).ToString("0.#####"))
        Return xmlStr
    End Function

    ''' <summary>
    ''' Reads what GetXMLValues wrote, in the same units. Fields are set directly, so no
    ''' PropertyChanged is raised.
    ''' </summary>
    Public Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        m_section = SellaVia.XML.ParseEnum(Of HIT.Contract.Sc.EScSection)(xmlNode.SelectSingleNode("Section"), "value", m_section)
        m_maxVed.Value(SellaVia.Measurement.Pointload.N) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("maxVed"), "value", 0)
        m_maxMed.Value(SellaVia.Measurement.PointMoment.kNm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("maxMed"), "value", 0)
        m_minMed.Value(SellaVia.Measurement.PointMoment.kNm) = SellaVia.XML.GetAttributes(Of Double)(xmlNode.SelectSingleNode("minMed"), "value", 0)
    End Sub

    ''' <summary>
    ''' Keys are the full type name plus the field name, and args is not used. Each key is removed
    ''' first because IDictionary.Add throws when the key already exists.
    ''' </summary>
    Public Sub getValues(ByRef dictionary As System.Collections.IDictionary, args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.getValues
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_section") Then dictionary.Remove(GetType(LoadsSc).ToString & ".m_section")
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_maxVed") Then dictionary.Remove(GetType(LoadsSc).ToString & ".m_maxVed")
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_maxMed") Then dictionary.Remove(GetType(LoadsSc).ToString & ".m_maxMed")
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_minMed") Then dictionary.Remove(GetType(LoadsSc).ToString & ".m_minMed")

        ' The measurement fields are stored as they are, not as numbers in a unit, and setValues
        ' assigns them back unchanged.
        dictionary.Add(GetType(LoadsSc).ToString & ".m_section", m_section)
        dictionary.Add(GetType(LoadsSc).ToString & ".m_maxVed", m_maxVed)
        dictionary.Add(GetType(LoadsSc).ToString & ".m_maxMed", m_maxMed)
        dictionary.Add(GetType(LoadsSc).ToString & ".m_minMed", m_minMed)
    End Sub

    ''' <summary>
    ''' Only keys present in the dictionary are restored; other fields keep their values.
    ''' </summary>
    Public Sub setValues(ByVal dictionary As System.Collections.IDictionary, ByVal args As System.ComponentModel.PropertyChangedEventArgs) Implements IMap.setValues
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_section") Then m_section = dictionary(GetType(LoadsSc).ToString & ".m_section")
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_maxVed") Then m_maxVed = dictionary(GetType(LoadsSc).ToString & ".m_maxVed")
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_maxMed") Then m_maxMed = dictionary(GetType(LoadsSc).ToString & ".m_maxMed")
        If dictionary.Contains(GetType(LoadsSc).ToString & ".m_minMed") Then m_minMed = dictionary(GetType(LoadsSc).ToString & ".m_minMed")
    End Sub

#Region "IModel"
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements SellaVia.Common.IModel.PropertyChanged
    Private Sub firePropertyChangedEvent(args As System.ComponentModel.PropertyChangedEventArgs)
        ' The instance itself is the sender of every event this class raises.
        RaiseEvent PropertyChanged(Me, args)
    End Sub
#End Region
End Class
