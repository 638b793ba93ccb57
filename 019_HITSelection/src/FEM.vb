' Holds summary records for selected elements and a set of section forces, all marked
' serializable. TASumElements and HTSumElements each summarise one element: they copy its values
' either from a selectable element wrapper or from another summary, and they start Count at 1.
' TASumElements can also be filled from an XML node by reflecting over its own properties.
' SCForces creates its three force and moment values once in the constructor. Every Clone makes a
' deep copy through a BinaryFormatter round trip.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports SellaVia
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Contract.Sc
Imports SellaVia.XML

''' <summary>
''' Summary of one element of the type handled through ITAElement; Count is set to 1 by the two
''' copying constructors and read from XML by the third.
''' </summary>
<Serializable>
Public Class TASumElements
    Implements ITASumElements

    ''' <summary>
    ''' Values are copied only when the wrapper is the generic ISelectableHitElement(Of ITAElement);
    ''' any other wrapper leaves every property at its default, yet Count is still 1. utiliz_M,
    ''' utiliz_V and Data are not copied here.
    ''' </summary>
    Sub New(element As ISelectableHitElement)
        If TypeOf element Is ISelectableHitElement(Of ITAElement) Then
            With CType(element, ISelectableHitElement(Of ITAElement))
                Me.Position = .Element.Position
                Me.Type = .Element.Type
                Me.ArticleNumber = .Element.ArticleNumber
                Me.Weight = .Element.Weight
                Me.h = .Element.h
                Me.Length = .Element.Length
                Me.MainType = .Element.MainType
                Me.LoadFactor = .Element.LoadFactor
                Me.IsElementOnTheHead = .Element.IsElementOnTheHead
                Me.StaticForces = .Element.StaticForces
            End With
        End If
        Me.Count = 1
    End Sub

    ''' <summary>
    ''' Copies from another summary, but Count is reset to 1 instead of taken from the source;
    ''' utiliz_M, utiliz_V and Data are not copied.
    ''' </summary>
    Sub New(firstElement As ITASumElements)
        With firstElement
            Me.Position = .Position
            Me.Type = .Type
            Me.ArticleNumber = .ArticleNumber
            Me.Weight = .Weight
            Me.h = .h
            Me.Length = .Length
            Me.MainType = .MainType
            Me.LoadFactor = .LoadFactor
            Me.IsElementOnTheHead = .IsElementOnTheHead
            Me.StaticForces = firstElement.StaticForces
        End With
        Me.Count = 1
    End Sub

    Public Property Count() As Integer Implements ITASumElements.Count

    Public Property Position() As String Implements ITASumElements.Position

    Public Property Type() As String Implements ITASumElements.Type

    Public Property MainType() As String Implements ITASumElements.MainType

    Public Property Length() As Double Implements ITASumElements.Length

    Public Property h() As Double Implements ITASumElements.h

    Public Property utiliz_M() As Double Implements ITASumElements.utiliz_M

    Public Property utiliz_V() As Double Implements ITASumElements.utiliz_V

    Public Property Weight() As Double Implements ITASumElements.Weight

    Public Property ArticleNumber() As String Implements ITASumElements.ArticleNumber

    Public Property LoadFactor() As Double Implements ITASumElements.LoadFactor

    ''' <summary>
    ''' One property serves both ITASumElements and IHitElement, so both interfaces see the same
    ''' flag.
    ''' </summary>
    Public Property IsElementOnTheHead As Boolean Implements ITASumElements.IsElementOnTheHead, IHitElement.IsElementOnTheHead

    Public Property Data As IHit2DataElement Implements ITASumElements.Data

    Public Property StaticForces As ITAForces Implements ITASumElements.StaticForces

    ''' <summary>
    ''' Walks every public property by reflection. An interface-typed property (StaticForces, and
    ''' also Data) is not read from XML; instead StaticForces is set to a new TAForces, so Data
    ''' stays Nothing.
    ''' </summary>
    Public Sub New(xmlNode As XmlNode)
        Dim properties = Me.GetType.GetProperties
        For i As Integer = 0 To properties.Length - 1
            If properties(i).PropertyType.IsInterface Then
                Me._StaticForces = New TAForces
            Else

                ' The child node is selected by the property's name relative to xmlNode, and its
                ' "value" attribute is requested, so the XML needs one child element per property,
                ' named exactly like it.
                Dim value = GetAttributes(Of Object)(xmlNode.SelectSingleNode(properties(i).Name), "value", properties(i).GetValue(Me, Nothing))

                ' Read-only properties are skipped after their value has been read.
                If properties(i).CanWrite Then

                    ' Enums are detected by their base type and parsed from the value's text.
                    ' Other types go through Convert.ChangeType, which uses the current culture
                    ' and throws if the text does not fit, for example non-numeric text for a
                    ' Double property.
                    If properties(i).PropertyType.BaseType Is GetType(System.Enum) Then
                        properties(i).SetValue(Me, System.Enum.Parse(properties(i).PropertyType, value.ToString), Nothing)
                    Else
                        properties(i).SetValue(Me, Convert.ChangeType(value, properties(i).PropertyType), Nothing)
                    End If
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Deep copy: serializing writes the whole object graph, rewinding to position 0 lets
    ''' Deserialize read it back, and the result shares no references with Me. Every referenced
    ''' object, such as StaticForces and Data, must be serializable or Serialize throws.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim ms As MemoryStream = New MemoryStream()
        Dim bf = New BinaryFormatter()
        bf.Serialize(ms, Me)
        ms.Seek(0, SeekOrigin.Begin)
        Dim clonedObject As Object = bf.Deserialize(ms)
        ms.Close()
        Return clonedObject
    End Function

    Public Function CompareTo(other As ITAElement) As Integer Implements IComparable(Of ITAElement).CompareTo
        Throw New NotImplementedException()
    End Function
End Class


''' <summary>
''' Summary of one element of the type handled through IHTElement; it also carries utilization
''' values and the resistances HRdParallel, HRdPerpendicular and MRd.
''' </summary>
<Serializable>
Public Class HTSumElements
    Implements IHTSumElements

    ''' <summary>
    ''' As with TASumElements, the values are copied only for the generic ISelectableHitElement(Of
    ''' IHTElement); other wrappers give an empty summary with Count 1. Data is not copied on this
    ''' path.
    ''' </summary>
    Sub New(element As ISelectableHitElement)
        If TypeOf element Is ISelectableHitElement(Of IHTElement) Then
            With CType(element, ISelectableHitElement(Of IHTElement))
                Me.Position = .Element.Position
                Me.Type = .Element.Type
                Me.ArticleNumber = .Element.ArticleNumber
                Me.Weight = .Element.Weight
                Me.utiliz_M = .Element.utiliz_M
                Me.utiliz_V = .Element.utiliz_V
                Me.utiliz_HII = .Element.utiliz_HII
                Me.utiliz_HL = .Element.utiliz_HL
                Me.h = .Element.h
                Me.Length = .Element.Length
                Me.MainType = .Element.MainType
                Me.LoadFactor = .Element.LoadFactor
                Me.IsElementOnTheHead = .Element.IsElementOnTheHead
                Me.StaticForces = .Element.StaticForces
                Me.HRdParallel = .Element.HRdParallel
                Me.HRdPerpendicular = .Element.HRdPerpendicular
                Me.MRd = .Element.MRd
            End With
        End If
        Me.Count = 1
    End Sub

    ''' <summary>
    ''' Unlike the wrapper constructor, this one also copies Data; Count still restarts at 1.
    ''' </summary>
    Sub New(firstElement As IHTSumElements)
        With firstElement
            Me.Position = .Position
            Me.Type = .Type
            Me.ArticleNumber = .ArticleNumber
            Me.Weight = .Weight
            Me.utiliz_M = .utiliz_M
            Me.utiliz_V = .utiliz_V
            Me.utiliz_HII = .utiliz_HII
            Me.utiliz_HL = .utiliz_HL
            ' Data is read through the IHTElement interface, so the object passed in must also
            ' implement IHTElement or the cast throws InvalidCastException.
            Me.Data = CType(firstElement, IHTElement).Data
            Me.h = .h
            Me.Length = .Length
            Me.MainType = .MainType
            Me.LoadFactor = .LoadFactor
            Me.IsElementOnTheHead = .IsElementOnTheHead
            Me.StaticForces = firstElement.StaticForces
            Me.HRdParallel = firstElement.HRdParallel
            Me.HRdPerpendicular = firstElement.HRdPerpendicular
            Me.MRd = firstElement.MRd
        End With
        Me.Count = 1
    End Sub

    Public Property Count() As Integer Implements IHTSumElements.Count

    Public Property Position() As String Implements IHTSumElements.Position

    Public Property Type() As String Implements IHTSumElements.Type

    Public Property MainType() As String Implements IHTSumElements.MainType

    Public Property Length() As Double Implements IHTSumElements.Length

    Public Property h() As Double Implements IHTSumElements.h

    Public Property utiliz_M() As Double Implements IHTSumElements.utiliz_M

    Public Property utiliz_V() As Double Implements IHTSumElements.utiliz_V

    Public Property Weight() As Double Implements IHTSumElements.Weight

    Public Property ArticleNumber() As String Implements IHTSumElements.ArticleNumber

    Public Property LoadFactor() As Double Implements IHTSumElements.LoadFactor

    Public Property IsElementOnTheHead As Boolean Implements IHTSumElements.IsElementOnTheHead

    Public Property Data As IHit2DataElement Implements IHTSumElements.Data

    Public Property utiliz_HII As Double Implements IHTSumElements.utiliz_HII

    Public Property utiliz_HL As Double Implements IHTSumElements.utiliz_HL

    Public Property StaticForces As IHTForces Implements IHTSumElements.StaticForces

    Public Property HRdParallel As Pointload Implements IHTSumElements.HRdParallel

    Public Property HRdPerpendicular As Pointload Implements IHTSumElements.HRdPerpendicular

    Public Property MRd As PointMoment Implements IHTSumElements.MRd
    ''' <summary>
    ''' Private explicit implementation that routes IHTElement.Data to the public Data property, so
    ''' both interfaces return the same value.
    ''' </summary>
    Private ReadOnly Property DataInterFace As IHit2DataElement Implements IHTElement.Data
        Get
            Return Me.Data
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim ms As MemoryStream = New MemoryStream()
        Dim bf = New BinaryFormatter()
        bf.Serialize(ms, Me)
        ms.Seek(0, SeekOrigin.Begin)
        Dim clonedObject As Object = bf.Deserialize(ms)
        ms.Close()
        Return clonedObject
    End Function

    Public Function CompareTo(other As IHTElement) As Integer Implements IComparable(Of IHTElement).CompareTo
        Throw New NotImplementedException
    End Function
End Class

''' <summary>
''' Holds the maximum shear force and the maximum and minimum moments of a section, plus which
''' section they belong to.
''' </summary>
<Serializable>
Public Class SCForces
    Implements IScForces

    Private m_maxVEd As Pointload
    Private m_maxMEd As PointMoment
    Private m_minMEd As PointMoment

    ''' <summary>
    ''' Each value is created by its factory method here, so the properties never return Nothing
    ''' after construction.
    ''' </summary>
    Public Sub New()
        Me.m_maxVEd = Pointload.Create()
        Me.m_maxMEd = PointMoment.Create()
        Me.m_minMEd = PointMoment.Create()
    End Sub

    ''' <summary>
    ''' Read-only: callers cannot replace the stored value through this property, only read it.
    ''' </summary>
    Public ReadOnly Property maxVEd As Pointload Implements IScForces.maxVEd
        Get
            Return m_maxVEd
        End Get
    End Property

    Public ReadOnly Property maxMEd As PointMoment Implements IScForces.maxMEd
        Get
            Return m_maxMEd
        End Get
    End Property

    Public ReadOnly Property minMEd As PointMoment Implements IScForces.minMEd
        Get
            Return m_minMEd
        End Get
    End Property


    ''' <summary>
    ''' One method satisfies both ICloneable.Clone and IStaticForces.Clone, using the same
    ''' serialize-and-deserialize deep copy as the summary classes.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone, IStaticForces.Clone
        Dim ms As MemoryStream = New MemoryStream()
        Dim bf = New BinaryFormatter()
        bf.Serialize(ms, Me)
        ms.Seek(0, SeekOrigin.Begin)
        Dim clonedObject As Object = bf.Deserialize(ms)
        ms.Close()
        Return clonedObject
    End Function


    ''' <summary>
    ''' Not set in the constructor, so until assigned it holds the enum's zero value.
    ''' </summary>
    Public Property Section As EScSection Implements IScForces.Section


End Class
