' Represents one element of a merged result that can stand for several identical selected
' elements, with Count telling how many. Each copy constructor takes every value from a first
' element, either a selectable element wrapper or another merged element, and starts Count at 1.
' The XML constructor fills the writable properties by reflection, rebuilds line-based static
' forces only when unit_V is kN/m, and reads the three ratio fields directly. CompareTo orders
' elements by descending moment utilization, then shear utilization, then type. Clone makes a deep
' copy by binary serialization. MainType and the ratio fields drive the moment-to-shear check in
' IsMedVedRatioSuccess and MedVedRatio.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports System.Math
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports SellaVia
Imports HIT.Contract.Sc

<Serializable>
Public Class Hit2SumElements
    Implements IHit2SumElements

    ''' <summary>
    ''' Leaves Count at 0 and every other value at its field default; being protected, it is
    ''' reachable only from derived classes.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        Me.IsElementOnTheHead = False
        Me.HeightOffset = HeightOffsetType.NoOffset

    End Sub

    ''' <summary>
    ''' Accepts the non-generic wrapper but copies values only when it is the IHit2Element form; any
    ''' other wrapper yields an element with default values that still has Count 1.
    ''' </summary>
    Sub New(firstElement As ISelectableHitElement)
        Me.IsElementOnTheHead = False
        Me.HeightOffset = HeightOffsetType.NoOffset


        If TypeOf firstElement Is ISelectableHitElement(Of IHit2Element) Then
            ' The implicit narrowing assignment relies on the TypeOf test above, so the conversion
            ' cannot fail here.
            Dim first As ISelectableHitElement(Of IHit2Element) = firstElement
            Me.Position = first.Element.Position
            ' Static forces, data, fallback, building physics, costs and edge failure are assigned
            ' as returned by the source getters, with no Clone call here.
            Me._StaticForces = first.Element.StaticForces
            Me.Type = first.Element.Type
            Me.ArticleNumber = first.Element.ArticleNumber
            Me.Weight = first.Element.Weight
            Me.allow_Mminus = first.Element.allow_Mminus
            Me.allow_Mplus = first.Element.allow_Mplus
            Me.allow_Vplus = first.Element.allow_Vplus
            Me.allow_Vminus = first.Element.allow_Vminus
            Me.utiliz_M = first.Element.utiliz_M
            Me.utiliz_V = first.Element.utiliz_V
            Me.unit_M = first.Element.unit_M
            Me.unit_V = first.Element.unit_V
            Me.Fallback = first.Element.Fallback
            Me.Data = first.Element.Data
            Me.V_to_utiliz_V = first.Element.V_to_utiliz_V
            Me.VRes_to_utiliz_V = first.Element.VRes_to_utiliz_V
            Me.M_to_utiliz_M = first.Element.M_to_utiliz_M
            Me.MRes_to_utiliz_M = first.Element.MRes_to_utiliz_M
            Me.Is1_3VRdStatisfied = first.Element.Is1_3VRdStatisfied
            Me.IsElementOnTheHead = first.Element.IsElementOnTheHead
            Me.HeightOffset = first.Element.HeightOffset
            Me.h = first.Element.h
            Me.Length = first.Element.Length
            Me.MainType = first.Element.MainType
            ' The ratio values and load factor go straight into fields because their properties
            ' are read-only.
            Me._LimitMedVedRatio = first.Element.LimitMedVedRatio
            Me._Med_Ratio = first.Element.Med_Ratio
            Me._Ved_Ratio = first.Element.Ved_Ratio
            Me._LoadFactor = first.Element.LoadFactor
            Me.m_BuildingPhysics = first.Element.BuildingPhysics
            Me.m_Costs = first.Element.Costs
            Me.ConcreteEdgeFailure = first.Element.ConcreteEdgeFailure
            Me.DefaultSortIndex = first.Element.DefaultSortIndex
        End If
        ' Count is 1 even when the TypeOf test failed and nothing was copied.
        Me._Count = 1

    End Sub

    ''' <summary>
    ''' Copies the same set of values as the wrapper constructor, but Count is reset to 1 rather
    ''' than taken from the source element.
    ''' </summary>
    Sub New(firstElement As IHit2SumElements)
        Me.IsElementOnTheHead = False
        Me.HeightOffset = HeightOffsetType.NoOffset


        Me.Position = firstElement.Position
        Me._StaticForces = firstElement.StaticForces
        Me.Type = firstElement.Type
        Me.ArticleNumber = firstElement.ArticleNumber
        Me.Weight = firstElement.Weight
        Me.allow_Mminus = firstElement.allow_Mminus
        Me.allow_Mplus = firstElement.allow_Mplus
        Me.allow_Vplus = firstElement.allow_Vplus
        Me.allow_Vminus = firstElement.allow_Vminus
        Me.utiliz_M = firstElement.utiliz_M
        Me.utiliz_V = firstElement.utiliz_V
        Me.unit_M = firstElement.unit_M
        Me.unit_V = firstElement.unit_V
        Me.Fallback = firstElement.Fallback
        Me.Data = firstElement.Data
        Me.V_to_utiliz_V = firstElement.V_to_utiliz_V
        Me.VRes_to_utiliz_V = firstElement.VRes_to_utiliz_V
        Me.M_to_utiliz_M = firstElement.M_to_utiliz_M
        Me.MRes_to_utiliz_M = firstElement.MRes_to_utiliz_M
        Me.Is1_3VRdStatisfied = firstElement.Is1_3VRdStatisfied
        Me.IsElementOnTheHead = firstElement.IsElementOnTheHead
        Me.HeightOffset = firstElement.HeightOffset
        Me.h = firstElement.h
        Me.Length = firstElement.Length
        Me.MainType = firstElement.MainType
        Me._LimitMedVedRatio = firstElement.LimitMedVedRatio
        Me._Med_Ratio = firstElement.Med_Ratio
        Me._Ved_Ratio = firstElement.Ved_Ratio
        Me._LoadFactor = firstElement.LoadFactor
        Me.m_BuildingPhysics = firstElement.BuildingPhysics
        Me.m_Costs = firstElement.Costs
        Me.ConcreteEdgeFailure = firstElement.ConcreteEdgeFailure
        Me.DefaultSortIndex = firstElement.DefaultSortIndex
        Me._Count = 1

    End Sub

    ''' <summary>
    ''' Reads each property from a child node named after it, passing the property's current value
    ''' to GetAttributes as the fallback.
    ''' </summary>
    Sub New(xmlNode As System.Xml.XmlNode)
        Me.IsElementOnTheHead = False
        Me.HeightOffset = HeightOffsetType.NoOffset


        ' Reflection sees only public properties, so the private interface wrappers are never
        ' visited; public read-only ones are read but not set.
        Dim propertyInfos = Me.GetType.GetProperties()
        For i = 0 To propertyInfos.Length - 1
            If propertyInfos(i).PropertyType.IsInterface Then        'IStaticForces, IBuildingPhysics, ICosts, IHTForces , IReinforcement, IShearReinforcement
                If propertyInfos(i).Name = "StaticForces" Then        'IStaticForces
                    Dim staticForcesNode = xmlNode.SelectSingleNode(propertyInfos(i).Name)
                    ' unit_V is taken from XML here, whatever the property order. With any
                    ' other unit than "kN/m" the forces stay Nothing.
                    If staticForcesNode IsNot Nothing AndAlso SellaVia.XML.GetAttributes(Of Object)(xmlNode.SelectSingleNode("unit_V"), "value", Me.unit_V).ToString = "kN/m" Then
                        ' A fresh line-force object is created and then filled in place, property
                        ' by property, from the StaticForces child node.
                        Me._StaticForces = New Hit2StaticForcesLine
                        Dim staticForcesProperytInfos = Me.StaticForces.GetType.GetProperties()
                        For j = 0 To staticForcesProperytInfos.Length - 1
                            ' Each value is turned into text first, so the branches below can
                            ' split a quantity such as "12.5 kN/m" into unit and number.
                            Dim value = SellaVia.XML.GetAttributes(Of Object)(staticForcesNode.SelectSingleNode(staticForcesProperytInfos(j).Name), "value", staticForcesProperytInfos(j).GetValue(Me.StaticForces)).ToString
                            If GetType(LineMoment) Is staticForcesProperytInfos(j).PropertyType Then
                                Dim moment As LineMoment = staticForcesProperytInfos(j).GetValue(Me._StaticForces)
                                ' The pattern takes the first word/word run as the unit; for "12.5
                                ' kN/m" that is "kN/m", and the remaining "12.5" is parsed with
                                ' the current culture, so its decimal separator must match that
                                ' culture.
                                Dim unit = System.Text.RegularExpressions.Regex.Match(value, "\w*\/\w*").Value
                                Dim number = System.Convert.ToDouble(value.Replace(unit, "").Trim)
                                ' The number is stored through the unit-indexed Value property, so
                                ' it is interpreted in the unit written in the XML.
                                moment.Value(unit) = number
                            ElseIf GetType(Lineload) Is staticForcesProperytInfos(j).PropertyType Then
                                Dim load As Lineload = staticForcesProperytInfos(j).GetValue(Me._StaticForces)
                                Dim unit = System.Text.RegularExpressions.Regex.Match(value, "\w*\/\w*").Value
                                Dim number = System.Convert.ToDouble(value.Replace(unit, "").Trim)
                                load.Value(unit) = number
                            Else
                                ' Other properties are converted from their string form with
                                ' Convert.ChangeType, which throws if the text does not parse into
                                ' the property type.
                                staticForcesProperytInfos(j).SetValue(Me.StaticForces, Convert.ChangeType(value, staticForcesProperytInfos(j).PropertyType))
                            End If
                        Next
                    End If
                End If
            Else
                ' The current value, often a field default such as kN/m for unit_V, is what
                ' remains when the XML lacks this property.
                Dim value = SellaVia.XML.GetAttributes(Of Object)(xmlNode.SelectSingleNode(propertyInfos(i).Name), "value", propertyInfos(i).GetValue(Me))
                ' Read-only properties are skipped here; Med_Ratio, Ved_Ratio and
                ' LimitMedVedRatio are read into their fields after the loop. Count comes from
                ' XML or stays 0.
                If propertyInfos(i).CanWrite Then
                    ' Enums need Enum.Parse because Convert.ChangeType cannot turn a name like
                    ' NoOffset into an enum value; Enum.Parse here matches names case-sensitively.
                    If Not propertyInfos(i).PropertyType.BaseType Is GetType(System.Enum) Then
                        propertyInfos(i).SetValue(Me, Convert.ChangeType(value, propertyInfos(i).PropertyType))
                    Else
                        propertyInfos(i).SetValue(Me, [Enum].Parse(propertyInfos(i).PropertyType, value.ToString))
                    End If
                End If
            End If
        Next
        ' These three have no setters, so they are read into their fields here, with the untouched
        ' field values 0, 0 and 0.15 as fallbacks.
        Me._Med_Ratio = SellaVia.XML.GetAttributes(xmlNode.SelectSingleNode("Med_Ratio"), "value", Me._Med_Ratio)
        Me._Ved_Ratio = SellaVia.XML.GetAttributes(xmlNode.SelectSingleNode("Ved_Ratio"), "value", Me._Ved_Ratio)
        Me._LimitMedVedRatio = SellaVia.XML.GetAttributes(xmlNode.SelectSingleNode("LimitMedVedRatio"), "value", Me._LimitMedVedRatio)
    End Sub
    ''' <summary>
    ''' Sorts in descending order because the raw result is negated: utiliz_M 0.8 against 0.5 gives
    ''' 1, returned as -1, so the more utilized element comes first. Ties fall through to utiliz_V
    ''' and then to a culture-sensitive comparison of Type.
    ''' </summary>
    Public Function CompareTo(other As IHit2Element) As Integer Implements IComparable(Of IHit2Element).CompareTo
        Dim result As Integer = Me.utiliz_M.CompareTo(other.utiliz_M)
        If result = 0 Then
            result = Me.utiliz_V.CompareTo(other.utiliz_V)
        End If
        If result = 0 Then
            result = Me.Type.CompareTo(other.Type)
        End If
        Return result * -1
    End Function

    Private _Position As String = String.Empty
    Private _h As Double
    Private _V As Double
    Private _M As Double
    Private _Type As String = String.Empty
    Private _ArticleNumber As String = String.Empty
    Private _Weight As Double = 0
    Private _allow_Mplus As Double
    Private _allow_Vplus As Double
    Private _allow_Mminus As Double
    Private _allow_Vminus As Double
    Private _utiliz_M As Double
    Private _utiliz_V As Double
    ''' <summary>
    ''' These defaults are what the XML constructor falls back to when no unit node is present, and
    ''' kN/m is the one unit for which it rebuilds static forces.
    ''' </summary>
    Private _unit_M As String = "kNm/m"
    Private _unit_V As String = "kN/m"
    Private _Length As Double = 0
    Public Property DefaultSortIndex As Integer Implements IHit2Element.DefaultSortIndex

    Public Property M_to_utiliz_M As Double Implements IHit2Element.M_to_utiliz_M
    Public Property MRes_to_utiliz_M As Double Implements IHit2Element.MRes_to_utiliz_M

    Public Property V_to_utiliz_V As Double Implements IHit2Element.V_to_utiliz_V
    Public Property VRes_to_utiliz_V As Double Implements IHit2Element.VRes_to_utiliz_V

    ''' <summary>
    ''' Explicit interface members forward to the public properties, so one stored value serves both
    ''' the interface and direct callers.
    ''' </summary>
    Private ReadOnly Property IHit2Element_Is1_3VRdStatisfied As Boolean Implements IHit2Element.Is1_3VRdStatisfied
        Get
            Return Me.Is1_3VRdStatisfied
        End Get
    End Property
    Public Property Is1_3VRdStatisfied As Boolean
    Public Property IsElementOnTheHead As Boolean Implements IHit2Element.IsElementOnTheHead
    Private ReadOnly Property IHitElement_IsElementOnTheHead As Boolean Implements IHitElement.IsElementOnTheHead
        Get
            Return Me.IsElementOnTheHead
        End Get
    End Property
    Public Property HeightOffset As HeightOffsetType


#Region " real values"

    Public ReadOnly Property IHit2Element_HeightOffset As HeightOffsetType Implements IHit2Element.HeightOffset
        Get
            Return Me.HeightOffset
        End Get
    End Property
    Public Property allow_Mminus As Double Implements IHit2Element.allow_Mminus
        Get
            Return _allow_Mminus
        End Get
        Set(value As Double)
            _allow_Mminus = value
        End Set
    End Property
    Public Property allow_Mplus As Double Implements IHit2Element.allow_Mplus
        Get
            Return _allow_Mplus
        End Get
        Set(value As Double)
            _allow_Mplus = value
        End Set
    End Property
    Public Property allow_Vminus As Double Implements IHit2Element.allow_Vminus
        Get
            Return _allow_Vplus
        End Get
        Set(value As Double)
            _allow_Vplus = value
        End Set
    End Property
    Public Property allow_Vplus As Double Implements IHit2Element.allow_Vplus
        Get
            Return _allow_Vminus
        End Get
        Set(value As Double)
            _allow_Vminus = value
        End Set
    End Property
    Public Property ArticleNumber As String Implements IHitElement.ArticleNumber
        Get
            Return _ArticleNumber
        End Get
        Set(value As String)
            _ArticleNumber = value
        End Set
    End Property
    Public Property Position As String Implements IHitElement.Position
        Get
            Return _Position
        End Get
        Set(value As String)
            _Position = value
        End Set
    End Property
    Public Property Type As String Implements IHitElement.Type
        Get
            Return _Type
        End Get
        Set(value As String)
            _Type = value
        End Set
    End Property
    Public Property unit_M As String Implements IHit2Element.unit_M
        Get
            Return _unit_M
        End Get
        Set(value As String)
            _unit_M = value
        End Set
    End Property
    Public Property unit_V As String Implements IHit2Element.unit_V
        Get
            Return _unit_V
        End Get
        Set(value As String)
            _unit_V = value
        End Set
    End Property
    Public Property utiliz_M As Double Implements IHitElement.utiliz_M
        Get
            Return _utiliz_M
        End Get
        Set(value As Double)
            _utiliz_M = value
        End Set
    End Property
    Public Property utiliz_V As Double Implements IHitElement.utiliz_V
        Get
            Return _utiliz_V
        End Get
        Set(value As Double)
            _utiliz_V = value
        End Set
    End Property
    Public Property Weight As Double Implements IHitElement.Weight
        Get
            Return _Weight
        End Get
        Set(value As Double)
            _Weight = value
        End Set
    End Property
    Public Property h() As Double Implements IHitElement.h
        Get
            Return _h
        End Get
        Set(value As Double)
            _h = value
        End Set
    End Property
    Public Property Length As Double Implements IHitElement.Length
        Get
            Return _Length
        End Get
        Set(value As Double)
            _Length = value
        End Set
    End Property
    Public Property LoadFactor As Double Implements IHitElement.LoadFactor
        Get
            Return _LoadFactor
        End Get
        Set(value As Double)
            _LoadFactor = value
        End Set
    End Property
    Public Property MainType As String Implements IHitElement.MainType
        Get
            Return _MainType
        End Get
        Set(value As String)
            _MainType = value
        End Set
    End Property
    Private ReadOnly Property IHit2Element_Fallback As IHitResistance Implements IHit2Element.Fallback
        Get
            Return m_fallback
        End Get
    End Property

    Private ReadOnly Property IHit2Element_Data As IHit2DataElement Implements IHit2Element.Data
        Get
            Return Me.Data
        End Get
    End Property

    Public Property Data As IHit2DataElement

    Public Property Fallback As IHitResistance
        Get
            Return m_fallback
        End Get
        Set(value As IHitResistance)
            m_fallback = value
        End Set
    End Property
    Private m_fallback As IHitResistance


    ''' <summary>
    ''' And binds tighter than OrElse, so this reads: FK, or a zero shear ratio, or all of MV or
    ''' MVX, a negative moment ratio, a positive shear ratio, and |Med|/Ved plus 0.001 at least the
    ''' limit. With Med -0.3, Ved 2 and limit 0.15, 0.15 + 0.001 &gt;= 0.15 passes. The 0.001 lets a
    ''' ratio just under the limit, such as 0.1495, pass. OrElse stops before the division when
    ''' Ved_Ratio is 0.
    ''' </summary>
    Public ReadOnly Property IsMedVedRatioSuccess As Boolean Implements IHit2Element.IsMedVedRatioSuccess
        Get
            Return Me._MainType = "FK" _
            OrElse Me._Ved_Ratio = 0 _
            OrElse ((Me._MainType = "MV") Or Me._MainType = "MVX") _
            And Me._Med_Ratio < 0 And Me._Ved_Ratio > 0 _
            And Abs(Me._Med_Ratio) / Me._Ved_Ratio + 0.001 >= Me._LimitMedVedRatio
        End Get
    End Property
    Private _Med_Ratio As Double
    Private _Ved_Ratio As Double
    ''' <summary>
    ''' Default limit for the moment-to-shear check. It has no setter, so only the
    ''' constructors change it.
    ''' </summary>
    Private _LimitMedVedRatio As Double = 0.15
    ''' <summary>
    ''' Stays 1 unless a constructor copies another value in.
    ''' </summary>
    Private _LoadFactor As Double = 1

    Public ReadOnly Property LimitMedVedRatio As Double Implements IHit2Element.LimitMedVedRatio
        Get
            Return Me._LimitMedVedRatio
        End Get
    End Property

    Private _StaticForces As IStaticForces = Nothing
    Public ReadOnly Property Med_Ratio() As Double Implements IHit2Element.Med_Ratio
        Get
            Return _Med_Ratio
        End Get
    End Property
    Public ReadOnly Property Ved_Ratio() As Double Implements IHit2Element.Ved_Ratio
        Get
            Return _Ved_Ratio
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 for FK elements or when both ratios are 0. A nonzero moment ratio with a zero
    ''' shear ratio divides by 0.0 and yields positive infinity rather than an error. With Med -0.3
    ''' and Ved 2 the result is 0.15.
    ''' </summary>
    Public ReadOnly Property MedVedRatio() As Double Implements IHit2Element.MedVedRatio
        Get
            If Me._MainType = "FK" OrElse (Me._Med_Ratio = 0 And Me._Ved_Ratio = 0) Then
                Return 0
            Else
                Return Abs(Me._Med_Ratio) / Me._Ved_Ratio
            End If
        End Get
    End Property

#End Region

    Private _MainType As String = String.Empty
    ''' <summary>
    ''' Deep copy by serializing the whole object graph and reading it back; every object reachable
    ''' from the fields, including static forces, data and fallback, must be serializable or
    ''' Serialize throws.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim m_stream As MemoryStream = New MemoryStream()
        Dim m_binary As BinaryFormatter = New BinaryFormatter()
        m_binary.Serialize(m_stream, Me)
        m_stream.Seek(0, SeekOrigin.Begin)
        Clone = m_binary.Deserialize(m_stream)
        m_stream.Close()
    End Function
    ''' <summary>
    ''' Get or set the count of the same elements for merged element
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Count() As Integer Implements IHit2SumElements.Count
        Get
            Return _Count
        End Get
        Set(value As Integer)
            _Count = value
        End Set
    End Property
    Private _Count As Integer

    ''' <summary>
    ''' There is no setter, so only the constructors decide which forces object this element holds.
    ''' </summary>
    Public ReadOnly Property StaticForces As IStaticForces Implements IHit2Element.StaticForces
        Get
            Return Me._StaticForces
        End Get
    End Property

    Public ReadOnly Property BuildingPhysics As IBuildingPhysics Implements IHit2Element.BuildingPhysics
        Get
            Return m_BuildingPhysics
        End Get
    End Property
    Private m_BuildingPhysics As IBuildingPhysics
    Public ReadOnly Property Costs As ICosts Implements IHit2Element.Costs
        Get
            Return m_Costs
        End Get
    End Property
    Private m_Costs As ICosts

    ''' <summary>
    ''' Copied by the copy constructors but never read from XML, because its type is an interface,
    ''' so an XML-built element has Nothing here.
    ''' </summary>
    Public Property ConcreteEdgeFailure As IConcreteEdgeFailure Implements IHit2Element.ConcreteEdgeFailure
End Class
