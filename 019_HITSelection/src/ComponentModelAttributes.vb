Namespace Global.HIT.ComponentModelAttributes

    ''' <summary>The groups a member of the program's model belongs to.</summary>
    Public Enum HitCategories
        Selection
    End Enum

    ''' <summary>Marks the group a member belongs to.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class CategoryAttribute
        Inherits Attribute

        Public ReadOnly Property Category As HitCategories

        Public Sub New(category As HitCategories)
            Me.Category = category
        End Sub
    End Class

End Namespace
