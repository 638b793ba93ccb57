' Computes the allowed decisive length that expansion-joint validations check against, choosing it
' from the design code, the insulating width (HP or SP) and the main types of elements laid in the
' given sections. Derived validators use the protected position and database, and report through
' GetMessage using IdError and StatusType. GetAllowDecisiveLength is the entry point: it returns a
' fixed value, a width-only default, or the smallest of four per-type limits. Each per-type helper
' returns Double.MaxValue when its types are absent, so it drops out of the minimum.
Imports HIT.Contract
Imports HIT.Project
Imports FentaVan.Extensions

Public Class ExpansionJointValidation_Base
    ''' <summary>
    ''' Source of GeneralStatements (design code and insulating width), which every limit below
    ''' reads; set once in the constructor.
    ''' </summary>
    Protected ReadOnly m_position As HitPosition
    Protected m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Both arguments are required. DataBase is taken from the provider once here, and the DD and
    ''' US ZVX/ZDX limits dereference it, so an IHitDataBase must be available from the provider.
    ''' </summary>
    Public Sub New(position As HitPosition, serviceContainer As IServiceProvider)
        If position Is Nothing Then
            Throw New ArgumentNullException(NameOf(position))
        End If
        If serviceContainer Is Nothing Then
            Throw New ArgumentNullException(NameOf(serviceContainer))
        End If
        m_position = position
        m_serviceContainer = serviceContainer
        ' Messages default to Error severity until a caller changes StatusType.
        StatusType = Status.Error
        DataBase = m_serviceContainer.GetService(Of IHitDataBase)
    End Sub
    Public Property IdError As Integer
    Public Property StatusType As Status
    Protected DataBase As IHitDataBase
    ''' <summary>
    ''' Stamps the message with the current IdError, as text, and StatusType, so set those before
    ''' calling.
    ''' </summary>
    Protected Function GetMessage(text As String) As IValidatingMessage
        Return New ValidatingMessage(IdError.ToString, StatusType, text)
    End Function

    Friend Function GetAllowDecisiveLength(sections As IEnumerable(Of ILayingSection)) As Double
        ' The NL HIT2 check comes first, so that code gets 11300 even when sections is Nothing and
        ' regardless of element types.
        If m_position.GeneralStatements.DesignCode = "NL HIT2" Then
            '兼容том2手册满足的情况(有问题的时候,先检查这段代码)
            Return 11300
        ElseIf sections Is Nothing Then
            '默认计算方法
            Return GetAllowDecisiveLength_Default()
        ElseIf m_position.GeneralStatements.DesignCode = "US HIT2" Then
            '不需要间隔距离的EJ类型
            Dim intervalLengthMVX As Double = GetAllowDecisiveLength_MVX_US(sections)
            Dim intervalLengthDD As Double = GetAllowDecisiveLength_DD_US(sections)
            '要求间隔距离的EJ类型
            Dim intervalLengthZVX_ZDX As Double = GetAllowDecisiveLength_ZVX_ZDX_US(sections)
            ' The DDL/DVL limits are the same for US and other codes, so the shared helper is used
            ' in both branches.
            Dim intervalLengthDDL_DVL As Double = GetAllowDecisiveLength_DDL_DVL(sections)
            ' Min lets the strictest type present decide. For example, HP with one MVX (12600) and
            ' one DD whose shear bar is 12 (11700) gives 11700, while the ZVX/ZDX and DDL/DVL
            ' helpers contribute Double.MaxValue.
            Return Math.Min(Math.Min(Math.Min(intervalLengthMVX, intervalLengthDD), intervalLengthZVX_ZDX), intervalLengthDDL_DVL)
        Else
            '不需要间隔距离的EJ类型
            Dim intervalLengthMVX As Double = GetAllowDecisiveLength_MVX(sections)
            Dim intervalLengthDD As Double = GetAllowDecisiveLength_DD(sections)

            '要求间隔距离的EJ类型
            Dim intervalLengthZVX_ZDX As Double = GetAllowDecisiveLength_ZVX_ZDX(sections)
            Dim intervalLengthDDL_DVL As Double = GetAllowDecisiveLength_DDL_DVL(sections)
            ' For example, SP with one ZVX whose shear bar is 8 (23000) and one DD with bars 8 and
            ' 12 (19800) gives 19800.
            Return Math.Min(Math.Min(Math.Min(intervalLengthMVX, intervalLengthDD), intervalLengthZVX_ZDX), intervalLengthDDL_DVL)
        End If
    End Function
    ''' <summary>
    ''' Width-only limits, used when no sections are given; the values match the non-US MVX case.
    ''' </summary>
    Private Function GetAllowDecisiveLength_Default() As Double
        Select Case m_position.GeneralStatements.InsulatingWidth
            Case EInsulatingWidth.HP
                Return 13500
            Case EInsulatingWidth.SP
                Return 23000
        End Select
    End Function

    ''' <summary>
    ''' This is a presence test only: one MVX element anywhere in any section sets the limit, and
    ''' its count and dimensions are ignored.
    ''' </summary>
    Private Function GetAllowDecisiveLength_MVX(sections As IEnumerable(Of ILayingSection)) As Double
        If sections.SelectMany(Function(section) section.ElementList,
                           Function(section, element) New With {.section = section, .element = element}) _
                   .Where(Function(b) b.element.Element.MainType.Equals("MVX")).Select(Function(b) b.element.Element).Any Then
            Select Case m_position.GeneralStatements.InsulatingWidth
                Case EInsulatingWidth.HP
                    Return 13500
                Case EInsulatingWidth.SP
                    Return 23000
            End Select
        End If
        ' No MVX, or a width other than HP or SP, yields Double.MaxValue, so this helper then
        ' never lowers the minimum.
        Return Double.MaxValue
    End Function

    ''' <summary>
    ''' Each DD element is classified separately and the shortest resulting limit is kept.
    ''' </summary>
    Private Function GetAllowDecisiveLength_DD(sections As IEnumerable(Of ILayingSection)) As Double
        Dim lst = sections.SelectMany(Function(section) section.ElementList,
                         Function(section, element) New With {.section = section, .element = element}) _
                 .Where(Function(b) b.element.Element.MainType.Equals("DD")).Select(Function(b) b.element.Element)
        Dim ret As Double = Double.MaxValue
        If lst.Any Then
            For Each element In lst
                ' The bar diameters come from the database entry looked up by the element's Type,
                ' not from the element itself.
                Dim dataElement = CType(DataBase.DataElementFactory.GetElement(element.Type), IHit2DataElement)
                ' The larger of the shear and tension bar diameters decides. The 0.0001 margin
                ' keeps a diameter stored as 10.5 in the longer class, while bars of 8 and 12 give
                ' max 12 and the shorter class.
                If Math.Max(dataElement.ShearbarDiameter, dataElement.TensionbarDiameter) <= 10.5001 Then
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 13500)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 23000)
                    End Select
                Else
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 11700)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 19800)
                    End Select
                End If
            Next
        End If
        ' With no DD element, or with an unlisted width, ret stays Double.MaxValue.
        Return ret
    End Function

    Private Function GetAllowDecisiveLength_ZVX_ZDX(sections As IEnumerable(Of ILayingSection)) As Double
        Dim lst = sections.SelectMany(Function(section) section.ElementList,
                        Function(section, element) New With {.section = section, .element = element}) _
                .Where(Function(b) b.element.Element.MainType.Equals("ZVX") Or b.element.Element.MainType.Equals("ZDX")).Select(Function(b) b.element.Element)
        Dim ret As Double = Double.MaxValue
        If lst.Any Then
            For Each element In lst
                ' Unlike the DD helpers, this reads the shear diameter from the element's own Data
                ' through IHit2Element, and the tension bar is not considered.
                If CType(element, IHit2Element).Data.ShearbarDiameter <= 10.5001 Then
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 13500)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 23000)
                    End Select
                Else
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 11700)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 19800)
                    End Select
                End If
            Next
        End If
        ' Double.MaxValue when no ZVX or ZDX element exists.
        Return ret
    End Function

    Private Function GetAllowDecisiveLength_DDL_DVL(sections As IEnumerable(Of ILayingSection)) As Double
        Dim lst = sections.SelectMany(Function(section) section.ElementList,
                         Function(section, element) New With {.section = section, .element = element}) _
                 .Where(Function(b) b.element.Element.MainType.Equals("DDL") Or b.element.Element.MainType.Equals("DVL")).Select(Function(b) b.element.Element)
        Dim ret As Double = Double.MaxValue
        ' Any DDL or DVL gives a fixed limit with no per-element check. These are the lowest
        ' values here (HP 10100 below 11700, SP 17000 below 19800), so when present with HP or SP
        ' they decide the minimum.
        If lst.Any Then
            Select Case m_position.GeneralStatements.InsulatingWidth
                Case EInsulatingWidth.HP
                    Return 10100
                Case EInsulatingWidth.SP
                    Return 17000
            End Select
        End If
        Return ret
    End Function
    ''' <summary>
    ''' US counterpart of the MVX rule, with shorter limits than the non-US 13500 and 23000.
    ''' </summary>
    Private Function GetAllowDecisiveLength_MVX_US(sections As IEnumerable(Of ILayingSection)) As Double
        '不知道标准里面没有MVX的时候,间隔要不要加大,先不加大了
        '里面是有MVX的时候需要加大的
        If sections.SelectMany(Function(section) section.ElementList,
                               Function(section, element) New With {.section = section, .element = element}) _
                       .Where(Function(b) b.element.Element.MainType.Equals("MVX")).Select(Function(b) b.element.Element).Any Then
            Select Case m_position.GeneralStatements.InsulatingWidth
                Case EInsulatingWidth.HP
                    Return 12600
                Case EInsulatingWidth.SP
                    Return 21200
            End Select
        End If
        Return Double.MaxValue
    End Function
    Private Function GetAllowDecisiveLength_DD_US(sections As IEnumerable(Of ILayingSection)) As Double
        Dim lst = sections.SelectMany(Function(section) section.ElementList,
                               Function(section, element) New With {.section = section, .element = element}) _
                       .Where(Function(b) b.element.Element.MainType.Equals("DD")).Select(Function(b) b.element.Element)
        Dim ret As Double = Double.MaxValue
        If lst.Any Then
            For Each element In lst
                ' As in the non-US DD rule, diameters come from the database entry for the
                ' element's Type.
                Dim dataElement = CType(DataBase.DataElementFactory.GetElement(element.Type), IHit2DataElement)
                ' Only the shear bar diameter is compared here, against 10.0001 rather than the
                ' 10.5001 applied to the larger bar for other codes.
                If dataElement.ShearbarDiameter <= 10.0001 Then
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 12600)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 21200)
                    End Select
                Else
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 11700)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 19800)
                    End Select
                End If
            Next
        End If
        ' Shortest limit across all DD elements, or Double.MaxValue when there are none.
        Return ret


    End Function

    Private Function GetAllowDecisiveLength_ZVX_ZDX_US(sections As IEnumerable(Of ILayingSection)) As Double
        Dim lst = sections.SelectMany(Function(section) section.ElementList, Function(section, element) New With {.section = section, .element = element}) _
             .Where(Function(b) b.element.Element.MainType.Equals("ZVX") Or b.element.Element.MainType.Equals("ZDX")).Select(Function(b) b.element.Element)
        Dim ret As Double = Double.MaxValue
        If lst.Any Then
            For Each element In lst
                ' Unlike the non-US ZVX/ZDX helper, this reads the diameter from the database by
                ' Type instead of from the element's Data.
                Dim dataElement = DataBase.DataElementFactory.GetElement(element.Type)
                Dim shearDiameter = CType(dataElement, IHit2DataElement).ShearbarDiameter
                ' There are three diameter tiers: up to 8 keeps the longest limit, up to 10 an
                ' intermediate one, and anything larger the shortest. For example, HP with shear
                ' diameters 8 and 10 gives Min(13500, 13000) = 13000.
                If shearDiameter <= 8.0001 Then
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 13500)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 23000)
                    End Select
                ElseIf shearDiameter <= 10.0001 Then
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 13000)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 21700)
                    End Select
                Else
                    Select Case m_position.GeneralStatements.InsulatingWidth
                        Case EInsulatingWidth.HP
                            ret = Math.Min(ret, 11700)
                        Case EInsulatingWidth.SP
                            ret = Math.Min(ret, 19800)
                    End Select
                End If
            Next
        End If
        ' Double.MaxValue when no ZVX or ZDX element exists, so only present types constrain the
        ' US minimum.
        Return ret


    End Function
End Class
