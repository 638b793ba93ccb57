''' <summary>
''' A class to manage an element inside the HIT-Software.
''' </summary> 
<Serializable, Diagnostics.DebuggerDisplay("{Type}")>
Public MustInherit Class HitElement
    Implements Contract.IHitElement
    '-------------------------------------------------------------------------------'
    ' Variable declaration 														    '
    '-------------------------------------------------------------------------------'

#Region "Variables"

    ''' <summary>
    ''' Initialised so Position reads as a string rather than Nothing until a caller assigns
    ''' Nothing.
    ''' </summary>
    Private _Position As String = String.Empty

    Private _h As Double

    Private _Length As Double = 0

    ''' <summary>
    ''' No initialiser, so Type is Nothing until set; the DebuggerDisplay attribute on the class
    ''' shows it through the Type property.
    ''' </summary>
    Private _Type As String

    ''' <summary>
    ''' Utiliz within the moment calculation.
    ''' </summary>
    Protected _utiliz_M As Double


    ''' <summary>
    ''' Utiliz within the shear calculation.
    ''' </summary>
    Protected _utiliz_V As Double

    ''' <summary>
    ''' the Weight of the element. This value will be loaded from the database
    ''' </summary>
    Private _Weight As Double = 0

    ''' <summary>
    ''' the ArticleNumber, if an element is a Article.
    ''' </summary>
    Private _ArticleNumber As String = String.Empty

    ''' <summary>
    ''' a loadfactor, to choose a desired load or a resistance
    ''' </summary>
    Protected _LoadFactor As Double = 1.0

#End Region

    ''' <summary>
    ''' Derived classes supply MainType and the two utilisation hooks below. The LoadFactor setter
    ''' runs the hooks, and they can write the Protected _utiliz_M and _utiliz_V fields directly.
    ''' </summary>
    Public MustOverride Property MainType As String Implements Contract.IHitElement.MainType
    Protected MustOverride Sub SetUtiliz_M()
    Protected MustOverride Sub SetUtiliz_V()

    Public Property ArticleNumber As String Implements Contract.IHitElement.ArticleNumber
        Get
            Return _ArticleNumber
        End Get
        Set(ByVal value As String)
            _ArticleNumber = value
        End Set
    End Property

    Public Property h As Double Implements Contract.IHitElement.h
        Get
            Return _h
        End Get
        Set(value As Double)
            _h = value
        End Set
    End Property

    Public Property Length As Double Implements Contract.IHitElement.Length
        Get
            Return _Length
        End Get
        Set(ByVal value As Double)
            _Length = value
        End Set
    End Property

    Public Property Position As String Implements Contract.IHitElement.Position
        Get
            Return _Position
        End Get
        Set(ByVal value As String)
            _Position = value
        End Set
    End Property

    Public Property Type As String Implements Contract.IHitElement.Type
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' A value assigned here stays until something writes _utiliz_M again, such as a derived
    ''' SetUtiliz_M run by the LoadFactor setter.
    ''' </summary>
    Public Property utiliz_M As Double Implements Contract.IHitElement.utiliz_M
        Get
            Return _utiliz_M
        End Get
        Set(ByVal value As Double)
            _utiliz_M = value
        End Set
    End Property

    Public Property utiliz_V As Double Implements Contract.IHitElement.utiliz_V
        Get
            Return _utiliz_V
        End Get
        Set(ByVal value As Double)
            _utiliz_V = value
        End Set
    End Property

    Public Property Weight As Double Implements Contract.IHitElement.Weight
        Get
            Return _Weight
        End Get
        Set(ByVal value As Double)
            _Weight = value
        End Set
    End Property

    ''' <summary>
    ''' The new factor is stored before SetUtiliz_M and SetUtiliz_V run, so overrides that read
    ''' _LoadFactor see the new value. Assigning the same value again still reruns both hooks.
    ''' </summary>
    Public Property LoadFactor As Double Implements Contract.IHitElement.LoadFactor
        Set(value As Double)
            _LoadFactor = value
            Call SetUtiliz_M()
            Call SetUtiliz_V()
        End Set
        Get
            Return _LoadFactor
        End Get
    End Property

    ''' <summary>
    ''' Defined, if the element can have a element on his head.
    ''' </summary>
    Public Overridable Property IsElementOnTheHead As Boolean = False

    ''' <summary>
    ''' Explicit read-only interface implementation that forwards to the Overridable property, so
    ''' callers through Contract.IHitElement see a derived override but cannot change the value.
    ''' </summary>
    Private ReadOnly Property IHitElement_IsElementOnTheHead As Boolean _
        Implements Contract.IHitElement.IsElementOnTheHead

        Get
            Return IsElementOnTheHead
        End Get
    End Property

    ''' <summary>
    ''' Deep-copies the whole object graph by serialising it to memory with BinaryFormatter and
    ''' reading it back. Every object reachable from a derived instance must be Serializable, or
    ''' Serialize throws.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim stream As New IO.MemoryStream()
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

        formatter.Serialize(stream, Me)
        ' Rewind to the start: after Serialize the position is at the end, and Deserialize would
        ' have nothing to read.
        stream.Seek(0, IO.SeekOrigin.Begin)
        ' Copy has the same runtime derived type as Me and is returned as Object.
        Dim Copy = formatter.Deserialize(stream)
        stream.Close()
        Return Copy
    End Function

End Class
