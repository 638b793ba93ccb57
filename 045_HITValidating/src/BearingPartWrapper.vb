' Wraps an IBearingPart and forwards every member to it, raising PropertyChanged from the wrapper
' whenever a setter actually changes a value. Reads and writes go straight to the wrapped part, so
' the wrapper holds no copy of the data, and only changes made through the wrapper raise its
' event. BearingPartCase3FirstY builds on it to present x0 shifted by an extra offset Lk.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project

Friend Class BearingPartWrapper
    Implements IBearingPart

    ''' <summary>
    ''' Holds all bearing data and is set once by the constructor, which throws
    ''' ArgumentNullException for Nothing.
    ''' </summary>
    Private ReadOnly m_part As IBearingPart

    Public Sub New(part As IBearingPart)
        If part Is Nothing Then Throw New ArgumentNullException("part")
        Me.m_part = part
    End Sub

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements IBearingPart.PropertyChanged

    Public Property Errors As BearingPartErrorItem Implements IBearingPart.Errors
        Get
            Return m_part.Errors
        End Get
        Set(value As BearingPartErrorItem)
            ' Compared by reference, so assigning a different BearingPartErrorItem with equal
            ' contents still writes through and raises the event.
            If value IsNot m_part.Errors Then
                m_part.Errors = value
                firePropertyChanged(New ComponentModel.PropertyChangedEventArgs(NameOf(IBearingPart.Errors)))
            End If
        End Set
    End Property

    Public ReadOnly Property ClassType As BearingClassType Implements IBearingPart.ClassType
        Get
            Return m_part.ClassType
        End Get
    End Property

    Public Property l(unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.l
        Get
            Return m_part.l(unit)
        End Get
        Set(value As Double)
            ' The comparison uses the caller's unit, so writing the value already stored in that
            ' unit skips both the write and the event.
            If value <> m_part.l(unit) Then
                m_part.l(unit) = value
                ' Raised with the literal name "l".
                firePropertyChanged(New ComponentModel.PropertyChangedEventArgs("l"))
            End If
        End Set
    End Property

    Public Property Support As SupportType Implements IBearingPart.Support
        Get
            Return m_part.Support
        End Get
        Set(value As SupportType)
            If value <> m_part.Support Then
                m_part.Support = value
                firePropertyChanged(New ComponentModel.PropertyChangedEventArgs(NameOf(Support)))
            End If
        End Set
    End Property


    Public Overridable Property x0(unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.x0
        Get
            Return m_part.x0(unit)
        End Get
        Set(value As Double)
            ' For BearingPartCase3FirstY this receives the value already shifted by Lk, so the
            ' check and event concern the stored value.
            If value <> m_part.x0(unit) Then
                m_part.x0(unit) = value
                firePropertyChanged(New System.ComponentModel.PropertyChangedEventArgs(NameOf(x0)))
            End If
        End Set
    End Property

    Public Property HeightOffsetType As HeightOffsetType Implements IBearingPart.HeightOffsetType
        Get
            Return m_part.HeightOffsetType
        End Get
        Set(value As HeightOffsetType)
            If value <> m_part.HeightOffsetType Then
                m_part.HeightOffsetType = value
                firePropertyChanged(New System.ComponentModel.PropertyChangedEventArgs(NameOf(HeightOffsetType)))
            End If
        End Set
    End Property

    Public Property HeightOffsetWidth(unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.HeightOffsetWidth
        Get
            Return m_part.HeightOffsetWidth(unit)
        End Get
        Set(value As Double)
            If value <> Me.m_part.HeightOffsetWidth(unit) Then
                Me.m_part.HeightOffsetWidth(unit) = value
                firePropertyChanged(New System.ComponentModel.PropertyChangedEventArgs(NameOf(HeightOffsetWidth)))
            End If
        End Set
    End Property

    Public Property ConcreteCover(unit As MeasurementUnit(Of Linear)) As Double Implements IBearingPart.ConcreteCover
        Get
            Return m_part.ConcreteCover(unit)
        End Get
        Set(value As Double)
            If value <> Me.m_part.ConcreteCover(unit) Then
                Me.m_part.ConcreteCover(unit) = value
                firePropertyChanged(New System.ComponentModel.PropertyChangedEventArgs(NameOf(ConcreteCover)))
            End If
        End Set
    End Property

    Private Function GetXMLValues() As String Implements SellaVia.Data.IDataXMLValues.GetXMLValues
        ' The wrapped part must implement IDataXMLValues, or DirectCast throws
        ' InvalidCastException. Serialization covers only the wrapped part's data.
        Return DirectCast(m_part, SellaVia.Data.IDataXMLValues).GetXMLValues()
    End Function
    Private Sub SetXMLValues(ByVal xmlNode As System.Xml.XmlNode) Implements SellaVia.Data.IDataXMLValues.SetXMLValues
        DirectCast(m_part, SellaVia.Data.IDataXMLValues).SetXMLValues(xmlNode)
    End Sub

    ''' <summary>
    ''' Protected so derived classes raise the same event for their own properties, as Lk does.
    ''' </summary>
    Protected Sub firePropertyChanged(ByVal args As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, args)
    End Sub

End Class

Friend Class BearingPartCase3FirstY
    Inherits BearingPartWrapper

    ''' <summary>
    ''' Offset subtracted from the stored x0 on read and added back on write.
    ''' </summary>
    Private m_lk As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create()

    Public Sub New(part As IBearingPart)
        MyBase.New(part)
    End Sub

    ''' <summary>
    ''' Get subtracts Lk and Set adds it back. Example: with Lk=500, setting 1000 stores
    ''' 1500 and reads back 1000.
    ''' </summary>
    Default Public Overrides Property x0(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return MyBase.x0(unit) - m_lk.Value(unit)
        End Get
        Set(value As Double)
            MyBase.x0(unit) = value + m_lk.Value(unit)
        End Set
    End Property

    ''' <summary>
    ''' Changing Lk leaves the stored x0 untouched, so the visible x0 moves. For example, a stored
    ''' 1500 with Lk 500 reads 1000, and after Lk becomes 700 it reads 800. Only an Lk event is
    ''' raised, not one for x0.
    ''' </summary>
    Public Property Lk(unit As MeasurementUnit(Of Linear)) As Double
        Get
            Return m_lk.Value(unit)
        End Get
        Set(value As Double)
            If value <> m_lk.Value(unit) Then
                m_lk.Value(unit) = value
                firePropertyChanged(New System.ComponentModel.PropertyChangedEventArgs(NameOf(Lk)))
            End If
        End Set
    End Property

End Class
