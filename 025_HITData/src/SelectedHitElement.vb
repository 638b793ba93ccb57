Imports HIT.Contract

''' <summary>
''' Clone serializes the whole object, so T, ElementList contents and handlers attached to
''' ElementChanged must be serializable.
''' </summary>
<Serializable>
Public Class SelectedHitElement(Of T As IHitElement)

    Implements ISelectableHitElement(Of T)

    ''' <summary>
    ''' Shared by Element and HitElement; both setters raise ElementChanged after writing it.
    ''' </summary>
    Private _Element As T

#Region "Implementation ISelectableHitElement"

    ''' <summary>
    ''' Event for Notification, If Element Changded
    ''' </summary>
    Public Event ElementChanged As ISelectableHitElement.ElementChangedEventHandler Implements ISelectableHitElement.ElementChanged

    ''' <summary>
    ''' Rückgabewert für die Nutzung im Interface
    ''' </summary>
    <Obsolete("Set is Obsolete!")>
    Property HitElement As IHitElement Implements ISelectableHitElement.Element
        Get
            Return _Element
        End Get
        Set(value As IHitElement)
            ' DirectCast throws InvalidCastException if the value is not a T.
            _Element = DirectCast(value, T)
            OnElementChanged()
        End Set
    End Property

    ''' <summary>
    ''' Rückgabewert für die Nutzung im Interface
    ''' </summary>
    <Obsolete("Set is Obsolete!")>
    ReadOnly Property HitElementList As List(Of IHitElement) Implements ISelectableHitElement.ElementList
        Get
            ' Builds a new list on every read, so adding to it does not change ElementList.
            Dim rtn As New List(Of IHitElement)
            For Each item As IHitElement In _ElementList
                rtn.Add(item)
            Next
            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Rückgabewert für die Nutzung innerhalb des Codes
    ''' </summary>
    Public Property Element As T Implements ISelectableHitElement(Of T).Element
        Get
            Return _Element
        End Get
        Set(value As T)
            _Element = value
            ' Raised after the assignment so handlers see the new element, and raised even when
            ' the value did not change.
            OnElementChanged()
        End Set
    End Property

    ''' <summary>
    ''' Rückgabewert für die Nutzung innerhalb des Codes
    ''' </summary>
    Public ReadOnly Property ElementList As List(Of T) = New List(Of T) Implements ISelectableHitElement(Of T).ElementList

#End Region

#Region "Implementation ISelectableHitElement"

    Public Property xEnd As Double Implements ISelectableHitElement.xEnd
    Public Property xStart As Double Implements ISelectableHitElement.xStart

    ''' <summary>
    ''' Definieren des Default Index für das Selected-Element
    ''' </summary>
    Public Property DefaultSelecedIndex As Integer = -1 Implements ISelectableHitElement.DefaultSelecedIndex

    Public Property SpecialSortOrder As ESpecialSortOrder = ESpecialSortOrder.None Implements ISelectableHitElement.SpecialSortOrder

#End Region

    ''' <summary>
    ''' Methode zum aufruf des Event ElementChanged
    ''' </summary>
    Protected Sub OnElementChanged()
        ' With no handlers attached RaiseEvent does nothing.
        RaiseEvent ElementChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Deep-Copy-Implementation
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New IO.MemoryStream
        bf.Serialize(ms, Me)
        ms.Seek(0, System.IO.SeekOrigin.Begin)
        ' The copy has its own ElementList and element instances.
        Clone = bf.Deserialize(ms)
        ms.Close()
    End Function

End Class
