''' <summary>The building-site reinforcement of a main type (DBDesignCodeFundation.GetBuildingSiteReinforcement): one text per variant and the footnote.</summary>
Public Class BuildingSiteReinforcement
    Implements IBuildingSiteReinforcement

    ''' <summary>
    ''' Each variant has its own type, so passing the variants to the constructor in the wrong order
    ''' does not compile.
    ''' </summary>
    Public ReadOnly Property Bar As BarReinforcement
    Public ReadOnly Property Mesh As MeshReinforcement
    Public ReadOnly Property MeshAndBar As MeshAndBarReinforcement
    Public ReadOnly Property Footnote As String

    ''' <summary>
    ''' The arguments are stored as given with no null check, so any variant or the footnote may be
    ''' Nothing.
    ''' </summary>
    Public Sub New(bar As BarReinforcement, mesh As MeshReinforcement, meshAndBar As MeshAndBarReinforcement, footnote As String)
        Me.Bar = bar
        Me.Mesh = mesh
        Me.MeshAndBar = meshAndBar
        Me.Footnote = footnote
    End Sub
End Class

''' <summary>One variant's reinforcement text (column Reinforcement).</summary>
Public MustInherit Class ReinforcementVariant
    ''' <summary>
    ''' Set only by the constructor, so a variant's text never changes after creation.
    ''' </summary>
    Public ReadOnly Property Reinforcement As String

    ''' <summary>
    ''' Protected, so instances come only through the derived variant classes.
    ''' </summary>
    Protected Sub New(reinforcement As String)
        Me.Reinforcement = reinforcement
    End Sub
End Class

''' <summary>
''' The three subclasses add no members; they differ only in type, which is what tells the variants
''' apart.
''' </summary>
Public Class MeshReinforcement
    Inherits ReinforcementVariant
    Public Sub New(reinforcement As String)
        MyBase.New(reinforcement)
    End Sub
End Class

Public Class BarReinforcement
    Inherits ReinforcementVariant
    Public Sub New(reinforcement As String)
        MyBase.New(reinforcement)
    End Sub
End Class

Public Class MeshAndBarReinforcement
    Inherits ReinforcementVariant
    Public Sub New(reinforcement As String)
        MyBase.New(reinforcement)
    End Sub
End Class
