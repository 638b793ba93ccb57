Imports HIT.Project

Public MustInherit Class FemGeneration
    Implements IFemGeneration

    Public Sub New(ByVal serviceContainer As IServiceProvider)
    End Sub

    Public Overridable Sub Clear() Implements IFemGeneration.Clear
    End Sub
    Public Overridable Sub Init() Implements IFemGeneration.Init
    End Sub
    Public Overridable Sub NetGen() Implements IFemGeneration.NetGen
    End Sub
    Public Overridable Sub BearGen() Implements IFemGeneration.BearGen
    End Sub
    Public Overridable Sub LoadGen() Implements IFemGeneration.LoadGen
    End Sub
    Public Overridable Sub CombiGen() Implements IFemGeneration.CombiGen
    End Sub
End Class

<AttributeUsage(AttributeTargets.Class)>
Public Class FemGenerationAttribute
    Inherits Attribute
    Public Sub New(version As Integer, geometryCase As String, designCodes As String)
    End Sub
End Class

Public Class ConstraintLine
End Class
Public Class ConstraintLineList
End Class
