' A list of selectable HIT elements that raises events around replacements made through its
' indexer, passing the index. Because the indexer uses Shadows, writes through a List(Of T) or
' IList reference, and Add or Insert, raise no events.
Imports HIT.Contract

<Serializable>
Class SelectableHitElementList
    Inherits List(Of ISelectableHitElement)

    Public Event BeforeElementChanged(ByVal sender As Object, ByVal e As ElementChangedEventArgs)

    Public Event AfterElementChanged(ByVal sender As Object, ByVal e As ElementChangedEventArgs)

    Default Public Shadows Property Item(ByVal index As Integer) As ISelectableHitElement
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As ISelectableHitElement)
            ' Raised before the write, so handlers can still read the old entry at this index.
            OnBeforeElementChanged(index)

            Dim p As ISelectableHitElement = MyBase.Item(index)

            MyBase.Item(index) = value
            OnAfterElementChanged(index)
        End Set
    End Property


    Protected Sub OnBeforeElementChanged(ByVal index As Integer)

        RaiseEvent BeforeElementChanged(Me, New ElementChangedEventArgs(index))

    End Sub

    Protected Sub OnAfterElementChanged(ByVal index As Integer)

        RaiseEvent AfterElementChanged(Me, New ElementChangedEventArgs(index))

    End Sub

End Class
