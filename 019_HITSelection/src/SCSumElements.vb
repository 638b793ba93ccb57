' Holds the data of one steel-construction element together with a Count. It is built either from
' a selectable hit element that wraps an IScElement or from another IScSumElements, copying each
' element property. Clone makes a deep copy through a binary serialization round trip.
Imports HIT.Contract.Sc
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports HIT.Contract
Imports SellaVia.Measurement

<Serializable()>
Public Class SCSumElements
    Implements IScSumElements

    Public Sub New(element As ISelectableHitElement)
        ' When the element does not wrap an IScElement, no property is copied, and all of them
        ' keep their defaults (Nothing, 0 or False), while Count still becomes 1.
        If TypeOf element Is ISelectableHitElement(Of IScElement) Then
            Dim scBeam = CType(element, ISelectableHitElement(Of IScElement))
            Position = scBeam.Element.Position
            Type = scBeam.Element.Type
            MainType = scBeam.Element.MainType
            Length = scBeam.Element.Length
            h = scBeam.Element.h
            utiliz_M = scBeam.Element.utiliz_M
            utiliz_V = scBeam.Element.utiliz_V
            Weight = scBeam.Element.Weight
            ArticleNumber = scBeam.Element.ArticleNumber
            LoadFactor = scBeam.Element.LoadFactor
            IsElementOnTheHead = scBeam.Element.IsElementOnTheHead
            ' StaticForces and the allow_ values are assigned, not cloned, so the forces object is
            ' shared with the source element.
            StaticForces = scBeam.Element.StaticForces
            allow_Mminus = scBeam.Element.allow_Mminus
            allow_Mplus = scBeam.Element.allow_Mplus
            allow_Vplus = scBeam.Element.allow_Vplus
            utiliz_Mminus = scBeam.Element.utiliz_Mminus
            utiliz_Mplus = scBeam.Element.utiliz_Mplus
            utiliz_Vplus = scBeam.Element.utiliz_Vplus
        End If
        ' Count starts at 1 whether or not the element data was copied.
        _Count = 1
    End Sub

    ''' <summary>
    ''' Copies every element property of an existing sum but not its Count, which restarts at 1, and
    ''' not Data.
    ''' </summary>
    Public Sub New(firstElement As IScSumElements)
        Position = firstElement.Position
        Type = firstElement.Type
        MainType = firstElement.MainType
        Length = firstElement.Length
        h = firstElement.h
        utiliz_M = firstElement.utiliz_M
        utiliz_V = firstElement.utiliz_V
        Weight = firstElement.Weight
        ArticleNumber = firstElement.ArticleNumber
        LoadFactor = firstElement.LoadFactor
        IsElementOnTheHead = firstElement.IsElementOnTheHead
        StaticForces = firstElement.StaticForces
        allow_Mminus = firstElement.allow_Mminus
        allow_Mplus = firstElement.allow_Mplus
        allow_Vplus = firstElement.allow_Vplus
        utiliz_Mminus = firstElement.utiliz_Mminus
        utiliz_Mplus = firstElement.utiliz_Mplus
        utiliz_Vplus = firstElement.utiliz_Vplus
        _Count = 1
    End Sub

    Public Property Count As Integer Implements IScSumElements.Count

    Public Property Position As String Implements IHitElement.Position

    Public Property Type As String Implements IHitElement.Type

    Public Property MainType As String Implements IHitElement.MainType

    Public Property Length As Double Implements IHitElement.Length

    Public Property h As Double Implements IHitElement.h

    Public Property utiliz_M As Double Implements IHitElement.utiliz_M

    Public Property utiliz_V As Double Implements IHitElement.utiliz_V

    Public Property Weight As Double Implements IHitElement.Weight

    Public Property ArticleNumber As String Implements IHitElement.ArticleNumber

    Public Property LoadFactor As Double Implements IHitElement.LoadFactor

    ''' <summary>
    ''' A single property satisfies IsElementOnTheHead for both IHitElement and IScElement.
    ''' </summary>
    Public Property IsElementOnTheHead As Boolean Implements IHitElement.IsElementOnTheHead, IScElement.IsElementOnTheHead

    Public Property allow_Mminus As PointMoment Implements IScElement.allow_Mminus

    Public Property allow_Mplus As PointMoment Implements IScElement.allow_Mplus

    Public Property allow_Vplus As Pointload Implements IScElement.allow_Vplus

    Public Property utiliz_Mminus As Double Implements IScElement.utiliz_Mminus

    Public Property utiliz_Mplus As Double Implements IScElement.utiliz_Mplus

    Public Property utiliz_Vplus As Double Implements IScElement.utiliz_Vplus

    Public Property StaticForces As IScForces Implements IScElement.StaticForces

    ''' <summary>
    ''' Neither constructor sets Data, so it stays Nothing until it is assigned.
    ''' </summary>
    Public Property Data As IHit2DataElement Implements IScElement.Data

    Public Function CompareTo(other As IScElement) As Integer Implements IComparable(Of IScElement).CompareTo
        Throw New NotImplementedException
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim TempClone As Object
        ' BinaryFormatter walks the whole object graph, so every object reachable from this
        ' instance, including StaticForces and Data, must be serializable, or Serialize throws.
        Dim memStrm As MemoryStream = New MemoryStream()
        Dim binFormatter As BinaryFormatter = New BinaryFormatter()
        binFormatter.Serialize(memStrm, Me)
        ' Serialize leaves the stream positioned at its end, so it is rewound before Deserialize
        ' reads the bytes back.
        memStrm.Seek(0, SeekOrigin.Begin)
        TempClone = binFormatter.Deserialize(memStrm)
        memStrm.Close()
        Return TempClone
    End Function

End Class
