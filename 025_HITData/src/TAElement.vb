''' <summary>
''' Stores element data for the Contract.ITAElement interface: position, type, sizes, weight,
''' article number, load factor and a StaticForces reference are kept as set, while both
''' utilisations always read as 0 and discard assigned values. Clone makes a deep copy through
''' BinaryFormatter serialisation, so the object held in StaticForces must be serializable too.
''' CompareTo orders elements by their Type string. IsElementOnTheHead is set to False in the
''' constructor and is also exposed read-only through the IHitElement member.
''' </summary>
<Serializable, Diagnostics.DebuggerDisplay("{Type}")>
Public Class TAElement
    Implements Contract.ITAElement

    Private m_StaticForces As Contract.ITAForces

    Public Sub New()
        IsElementOnTheHead = False
    End Sub 'New

    Public Function Clone() As Object Implements ICloneable.Clone

        Dim stream As New IO.MemoryStream()
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

        formatter.Serialize(stream, Me)
        stream.Seek(0, IO.SeekOrigin.Begin)
        Dim Copy = formatter.Deserialize(stream)
        stream.Close()
        Return Copy
    End Function

    Public Function CompareTo(other As Contract.ITAElement) As Integer _
        Implements IComparable(Of Contract.ITAElement).CompareTo

        ' String.CompareTo compares culture-sensitively. This element's Type must be set, since
        ' calling CompareTo on Nothing throws.
        Return Type.CompareTo(DirectCast(other, Contract.IHitElement).Type)
    End Function

    Property Position As String Implements Contract.ITAElement.Position
    Property Type As String Implements Contract.ITAElement.Type
    Property MainType As String Implements Contract.ITAElement.MainType
    Property Length As Double Implements Contract.ITAElement.Length
    Public Property h As Double Implements Contract.ITAElement.h

    Property StaticForces As Contract.ITAForces Implements Contract.ITAElement.StaticForces
        Get
            Return m_StaticForces
        End Get
        Set(value As Contract.ITAForces)
            m_StaticForces = value
        End Set
    End Property

    Public Property utiliz_M As Double Implements Contract.ITAElement.utiliz_M
        Set(value As Double)
            'Nothing to to
        End Set
        Get
            Return 0
        End Get
    End Property

    Public Property utiliz_V As Double Implements Contract.ITAElement.utiliz_V
        Set(value As Double)
            'Nothing to to
        End Set
        Get
            Return 0
        End Get
    End Property
    Public Property Weight As Double Implements Contract.ITAElement.Weight
    Public Property ArticleNumber As String Implements Contract.ITAElement.ArticleNumber

    Public Property LoadFactor As Double Implements Contract.ITAElement.LoadFactor


    Public Property IsElementOnTheHead As Boolean Implements Contract.ITAElement.IsElementOnTheHead
    Private ReadOnly Property IHitElement_IsElementOnTheHead As Boolean _
        Implements Contract.IHitElement.IsElementOnTheHead

        Get
            Return IsElementOnTheHead
        End Get
    End Property
End Class
