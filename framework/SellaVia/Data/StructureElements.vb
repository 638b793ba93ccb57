Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Data

    ''' <summary>Base of every node of the project document: its caption and position number.</summary>
    <Serializable>
    Public MustInherit Class DataElement
        Private mText As String = String.Empty
        Private mPosition As String = String.Empty

        ''' <summary>Raised when Text is set (the project explorer shows the new caption).</summary>
        <NonSerialized> Public Event TextChanged As EventHandler

        Public Overridable Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = If(value, String.Empty)
                RaiseEvent TextChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Overridable Property Position As String
            Get
                Return mPosition
            End Get
            Set(value As String)
                mPosition = If(value, String.Empty)
            End Set
        End Property
    End Class

    ''' <summary>A node of the project tree: a component, a position or the project header.</summary>
    <Serializable>
    Public MustInherit Class StructureElement
        Inherits DataElement

        <NonSerialized> Private mParent As StructureComponent

        ''' <summary>The component holding this element; Nothing for the root component and the project.</summary>
        Public Property Parent As StructureComponent
            Get
                Return mParent
            End Get
            Friend Set(value As StructureComponent)
                mParent = value
            End Set
        End Property

        Public Overridable Function Clone() As StructureElement
            Return DirectCast(MemberwiseClone(), StructureElement)
        End Function
    End Class

    ''' <summary>One calculation of the project. The program derives its own position class from it.</summary>
    <Serializable>
    Public MustInherit Class StructurePosition
        Inherits StructureElement
        Implements INotifyPropertyChanged

        <NonSerialized> Private mUser As Object

        <NonSerialized>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property Name As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        ''' <summary>The user the position was made for (server mode only).</summary>
        Public Property User As Object
            Get
                Return mUser
            End Get
            Set(value As Object)
                mUser = value
            End Set
        End Property

        Public Overridable Function GetXMLValues() As String
            Return String.Empty
        End Function

        Public Overridable Sub SetXMLValues(xmlNode As System.Xml.XmlNode)
        End Sub

        Public Overridable ReadOnly Property Status As PositionStatus
            Get
                Return PositionStatus.Empty
            End Get
        End Property

        ''' <summary>A deep copy made by binary serialization, detached from the tree.</summary>
        Public Overrides Function Clone() As StructureElement
            Using ms As New MemoryStream()
                Dim formatter As New BinaryFormatter()
                formatter.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                Return DirectCast(formatter.Deserialize(ms), StructureElement)
            End Using
        End Function

        Protected Sub OnBasePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>A folder of the project tree holding positions and further components.</summary>
    <Serializable>
    Public Class StructureComponent
        Inherits StructureElement

        ''' <summary>The position a new position is copied from.</summary>
        Public Shared Property SpecificationForNewPosition As StructurePosition

        Private mComment As String = String.Empty
        Private ReadOnly mList As New List(Of StructureElement)

        Public Property Comment As String
            Get
                Return mComment
            End Get
            Set(value As String)
                mComment = If(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property List As List(Of StructureElement)
            Get
                Return mList
            End Get
        End Property

        Public Sub Add(element As StructureElement)
            element.Parent = Me
            mList.Add(element)
        End Sub
    End Class

    ''' <summary>The project header: three title lines, two address lines and the project number.</summary>
    <Serializable>
    Public Class StructureProject
        Inherits StructureElement
        Implements IStructureProject

        Private ReadOnly mBP As String() = {"", "", ""}
        Private ReadOnly mAdr As String() = {"", ""}
        Private mPrNr As String = String.Empty

        Public ReadOnly Property BP As String() Implements IStructureProject.BP
            Get
                Return mBP
            End Get
        End Property

        Public ReadOnly Property Adr As String() Implements IStructureProject.Adr
            Get
                Return mAdr
            End Get
        End Property

        Public Property PrNr As String Implements IStructureProject.PrNr
            Get
                Return mPrNr
            End Get
            Set(value As String)
                mPrNr = If(value, String.Empty)
            End Set
        End Property
    End Class

End Namespace

''' <summary>The project header as the page frame prints it.</summary>
Public Interface IStructureProject
    ReadOnly Property BP As String()
    ReadOnly Property Adr As String()
    Property PrNr As String
End Interface
