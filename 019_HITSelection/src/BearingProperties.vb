''' <summary>
''' Bündelt die Eigenschaften der Lagergeometrie
''' </summary>
''' <remarks></remarks>
Public Class BearingProperties
    Implements Contract.IBearingProperties

    ''' <summary>
    ''' Both offset members are reachable only through the IBearingProperties interface, because
    ''' their implementing properties are private.
    ''' </summary>
    Private m_HightOffsetType As Contract.HeightOffsetType
    Private m_HightOffsetWidth As Double
    Private m_nomC As Double

    ''' <summary>
    ''' The values are stored as given. Width and nomC are not range-checked.
    ''' </summary>
    Public Sub New(hightOffsetType As Contract.HeightOffsetType, hightOffsetWidth As Double, nomC As Double)
        m_HightOffsetType = hightOffsetType
        m_HightOffsetWidth = hightOffsetWidth
        m_nomC = nomC
    End Sub

    ''' <summary>
    ''' Der Typ des Höhen Offsets 
    ''' </summary>
    Private ReadOnly Property HightOffsetType As Contract.HeightOffsetType Implements Contract.IBearingProperties.HightOffsetType
        Get
            Return m_HightOffsetType
        End Get
    End Property

    ''' <summary>
    ''' Die Breite des Höhen Offsets
    ''' </summary>
    Private ReadOnly Property HightOffsetWidth As Double Implements Contract.IBearingProperties.HightOffsetWidth
        Get
            Return m_HightOffsetWidth
        End Get
    End Property


    ''' <summary>
    ''' Integralachsmass
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property nomC As Double Implements Contract.IBearingProperties.nomC
        Get
            Return m_nomC
        End Get
    End Property

End Class
