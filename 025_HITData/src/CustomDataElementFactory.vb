' Resolves an element name through two lookups, a source factory and a custom-element adapter, and
' implements the factory contract itself so it can stand wherever a plain factory is expected.
' SearchPattern sets the order: adapter only, adapter then source, source only, or source then
' adapter. The second lookup runs only when the first returns Nothing.
Imports FentaVan.Extensions
Imports HIT.Contract

Public Class CustomDataElementFactory
    Implements ICustomDataElementFactory
    Implements IHitDataElementFactory

    Private ReadOnly m_source As IHitDataElementFactory
    Private ReadOnly m_adapter As ICustomElementAdapter

    Public Sub New(source As IHitDataElementFactory, adapter As ICustomElementAdapter)
        m_source = source.ThrowIfNull("source")
        m_adapter = adapter.ThrowIfNull("adapter")
    End Sub

    ''' <summary>
    ''' Left at its default unless assigned after construction; GetElement reads it on every call,
    ''' so changing it affects all later lookups.
    ''' </summary>
    Public Property SearchPattern As ECustomElementNameSearchPattern Implements ICustomDataElementFactory.SearchPattern

    ReadOnly Property Source As IHitDataElementFactory Implements ICustomDataElementFactory.Source
        Get
            Return Me.m_source
        End Get
    End Property

    ReadOnly Property Adapter As ICustomElementAdapter Implements ICustomDataElementFactory.Adapter
        Get
            Return Me.m_adapter
        End Get
    End Property

    Public Function GetElement(name As String) As IHitDataElement Implements IHitDataElementFactory.GetElement
        Select Case Me.SearchPattern
            Case ECustomElementNameSearchPattern.All
                Return GetElementByAdapter(name)
            Case ECustomElementNameSearchPattern.Inclusive
                '* but, if nothing is found, it switches to the source element
                Dim element As IHitDataElement = GetElementByAdapter(name)
                ' Only a Nothing result triggers the fallback, so an adapter hit wins even if the
                ' source also knows the name.
                If Object.ReferenceEquals(element, Nothing) Then
                    '* switch
                    element = GetElementBySource(name)
                End If
                Return element
            Case ECustomElementNameSearchPattern.Exclusive
                Return GetElementBySource(name)
            Case ECustomElementNameSearchPattern.Unlimited
                '* look first into the source
                Dim element As IHitDataElement = GetElementBySource(name)
                If Object.ReferenceEquals(element, Nothing) Then
                    '* only if nothing is found, get it from the adapter
                    element = GetElementByAdapter(name)
                End If
                Return element
        End Select

        ' Reached only when SearchPattern holds a value matching none of the four cases.
        Throw New InvalidOperationException

    End Function


    Private Function GetElementBySource(name As String) As IHitDataElement
        Return Me.m_source.GetElement(name)
    End Function


    Private Function GetElementByAdapter(name As String) As IHitDataElement
        Return Me.m_adapter.GetElement(name)
    End Function

End Class
