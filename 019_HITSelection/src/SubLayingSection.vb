' Describes one stretch of a laying section, from xStart to xEnd, with its strategies, static
' forces and a selection status. Selection code later casts the status back to SelectionStatus and
' may set it to False.
Imports Hit.Contract

<Serializable()>
Public Class SubLayingSection
    Implements Contract.ISubLayingSection
    ''' <summary>
    ''' Created once per instance and exposed read-only; callers add strategies to this same list.
    ''' </summary>
    Public ReadOnly Property LayingStrategyList As New List(Of ILayingSectionStrategy) Implements ISubLayingSection.LayingStrategyList
    Public Property xStart As Double Implements ISubLayingSection.xStart
    Public Property xEnd As Double Implements ISubLayingSection.xEnd
    Private m_staticForces As IStaticForces
    Public Property StaticForces As IStaticForces Implements ISubLayingSection.StaticForces
        Get
            Return Me.m_staticForces
        End Get
        Set(value As IStaticForces)
            Me.m_staticForces = value
        End Set
    End Property
    Private m_status As ISelectionStatus
    Public Property Status As ISelectionStatus Implements ISubLayingSection.Status
        Get
            Return Me.m_status
        End Get
        Set(value As ISelectionStatus)
            Me.m_status = value
        End Set
    End Property

    ''' <summary>
    ''' Each new instance starts with a SelectionStatus already set to OK.
    ''' </summary>
    Sub New()
        Dim locSelectionStatus As New SelectionStatus
        locSelectionStatus.SetOK(True)
        Me.m_status = locSelectionStatus

    End Sub
End Class
