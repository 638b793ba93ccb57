' Keeps one shared registry that maps the main-type keys MVX, MVXL, DD, DDL, DVL, ZDX and ZVX to
' element factories. All of them are built from the same three input factories. Construct must run
' before GetFactory, which throws while the registry is empty.
Imports HIT.Project
Imports HIT.Contract
Imports HIT.Data.Contracts

Public NotInheritable Class SelectedElementFactories

    Private Shared ReadOnly m_factories As New Dictionary(Of String, ISelectedElementFactory)

    Public Shared Function GetFactory(mainType As String) As ISelectedElementFactory
        If m_factories.Count = 0 Then
            Throw New InvalidOperationException("SelectedElementFactories.Construct aufrufen...")
        End If
        Dim f As ISelectedElementFactory = Nothing
        ' Lookup uses the default case-sensitive string comparer. An unknown key leaves f as
        ' Nothing, which is returned without an error.
        m_factories.TryGetValue(mainType, f)
        Return f
    End Function

    Public Shared Sub Construct(hit2ElementFactory As ISimpleFactory(Of IHit2Element), selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of IHit2Element)), concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
        ' Dictionary.Add throws on a duplicate key, so a second Construct call fails at this first
        ' entry and the registry keeps its first set.
        m_factories.Add("MVX", New Mvx.Factory(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory))
        m_factories.Add("MVXL", New Mvxl.Factory(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory))
        m_factories.Add("DD", New Dd.Factory(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory))
        m_factories.Add("DDL", New Ddl.Factory(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory))
        m_factories.Add("DVL", New Dvl.Factory(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory))
        m_factories.Add("ZDX", New Zdx.Factory(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory))
        m_factories.Add("ZVX", New Zvx.Factory(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory))
    End Sub

End Class
