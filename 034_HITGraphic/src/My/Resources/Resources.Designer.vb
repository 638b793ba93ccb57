Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The strings of Resources.resx (embedded as HIT.Graphic.Resources).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Graphic.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property VerticalReactionForce() As String
            Get
                Return ResourceManager.GetString("VerticalReactionForce", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MomentOfAForce() As String
            Get
                Return ResourceManager.GetString("MomentOfAForce", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeformationOfSlab() As String
            Get
                Return ResourceManager.GetString("DeformationOfSlab", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LoadingCase() As String
            Get
                Return ResourceManager.GetString("LoadingCase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MinimumOfLoadcombination() As String
            Get
                Return ResourceManager.GetString("MinimumOfLoadcombination", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MaximumOfLoadcombination() As String
            Get
                Return ResourceManager.GetString("MaximumOfLoadcombination", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MinimumOfExtremeValues() As String
            Get
                Return ResourceManager.GetString("MinimumOfExtremeValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MaximumOfExtremeValues() As String
            Get
                Return ResourceManager.GetString("MaximumOfExtremeValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LoadsOnNodes() As String
            Get
                Return ResourceManager.GetString("LoadsOnNodes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property KnifeEdgeLoadOnLineSupport() As String
            Get
                Return ResourceManager.GetString("KnifeEdgeLoadOnLineSupport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ActualLoadingCase() As String
            Get
                Return ResourceManager.GetString("ActualLoadingCase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ActualLoadingCombination() As String
            Get
                Return ResourceManager.GetString("ActualLoadingCombination", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SectionAA() As String
            Get
                Return ResourceManager.GetString("SectionAA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SectionBB() As String
            Get
                Return ResourceManager.GetString("SectionBB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TheBearingLengthHasToBeAtLeastX() As String
            Get
                Return ResourceManager.GetString("TheBearingLengthHasToBeAtLeastX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TheMaximumValueForThisBearingMarginEqualsX() As String
            Get
                Return ResourceManager.GetString("TheMaximumValueForThisBearingMarginEqualsX", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
