' Validates the element selection for a case3 geometry. It gathers the elements of sections facing
' Y and -Y, leaves out main type "FK", and counts those not flagged IsMultipleY. It compares slab
' width B with an allowed decisive length, which ExpansionJointValidation_Base supplies in
' millimetres and is converted to metres. A message carrying IdError and StatusType is returned
' only when both directions hold such elements. Every other path, including a geometry that is not
' case3, returns Nothing.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Validating.Extensions

Public Class HitSelectionCase3Validation
    Protected ReadOnly m_position As HitPosition
    Protected ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(position As HitPosition, serviceContainer As IServiceProvider)
        If position Is Nothing Then Throw New ArgumentNullException("position")
        m_position = position
        m_serviceContainer = serviceContainer
        ' Status defaults to Error; callers can set StatusType and IdError before calling
        ' GetMessage.
        Me.StatusType = Contract.Status.Error
    End Sub
    Public Property IdError As Integer
    Public Property StatusType As Status
    ''' <summary>
    ''' Throws on null sections even when the geometry is not case3 and nothing would be checked.
    ''' </summary>
    Public Overridable Function GetMessage(ByVal sections As IEnumerable(Of ILayingSection)) As IValidatingMessage
        If sections Is Nothing Then Throw New ArgumentNullException("sections")
        ' The geometry case match ignores case, so "Case3" also qualifies.
        If String.Equals(m_position.Geometry.GeometryCase, "case3", StringComparison.InvariantCultureIgnoreCase) Then
            Dim slabWidthB As Double = CType(m_position.Geometry.GetComponentObject(Of Case3SlabGeometrie), Case2SlabGeometrie).B(Linear.m)


            ' Direction matches ignore case, but the "FK" exclusion is case-sensitive.
            Dim sourceDirectionY = sections.Where(Function(section) String.Equals(section.Direction, "Y", StringComparison.InvariantCultureIgnoreCase)) _
                    .SelectMany(Function(section) section.ElementList, _
                                Function(section, element) New With {.section = section, .element = element}) _
                    .Where(Function(b) Not b.element.Element.MainType.Equals("FK")) _
                    .Select(Function(b) b.element.Element)
            Dim sourceDirectionMinusY = sections.Where(Function(section) String.Equals(section.Direction, "-Y", StringComparison.InvariantCultureIgnoreCase)) _
                    .SelectMany(Function(section) section.ElementList, _
                                Function(section, element) New With {.section = section, .element = element}) _
                    .Where(Function(b) Not b.element.Element.MainType.Equals("FK")) _
                    .Select(Function(b) b.element.Element)

            ' Union removes duplicates, so an element listed in both directions counts once in
            ' cntXssT.
            Dim allHStandard = sourceDirectionY.Union(sourceDirectionMinusY)
            Dim cntXssT As Integer = allHStandard.Where(Function(element) Not element.IsMultipleY).Count

            Dim cntIPE As Integer = sourceDirectionY.Where(Function(element) Not element.IsMultipleY).Count
            Dim cntMinusIPE As Integer = sourceDirectionMinusY.Where(Function(element) Not element.IsMultipleY).Count

            ' True when no element in either direction lacks IsMultipleY, which includes the case
            ' of no elements at all.
            Dim havingMultipleY As Boolean = cntXssT = 0
            Dim havingIPEAndXssT As Boolean = cntIPE > 0 AndAlso cntMinusIPE > 0
            ' Exactly one direction has non-multiple elements, e.g. cntIPE 2 and cntMinusIPE 0.
            Dim havingIPEOrXssT As Boolean = (cntIPE > 0 OrElse cntMinusIPE > 0) AndAlso Not havingIPEAndXssT



            Dim allowDecisiveLength As Double = Me.GetAllowDecisiveLength.Value(Linear.m)

            ' Checked before any width comparison, so this message is returned whatever the slab
            ' width.
            If havingIPEAndXssT Then
                Return GetMessage(String.Format(My.Resources.Case3SelectionInvalidFormat, My.Resources.Case3SelectionOnlyOneHit2WithCsb))
            End If
            If slabWidthB <= allowDecisiveLength / 2 Then
                If havingMultipleY OrElse havingIPEOrXssT Then Return Nothing
            End If
            If slabWidthB <= allowDecisiveLength Then

                If havingMultipleY Then
                    Return Nothing
                End If
            End If
            If slabWidthB <= allowDecisiveLength Then

                If havingIPEOrXssT Then
                    Return Nothing
                End If
            End If
            If slabWidthB > allowDecisiveLength Then

                Return Nothing
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The message id is IdError rendered as a string.
    ''' </summary>
    Protected Function GetMessage(ByVal text As String) As IValidatingMessage
        Return New ValidatingMessage(IdError.ToString, StatusType, text)
    End Function
    Private Function GetAllowDecisiveLength() As Linear
        ' The result is treated as millimetres when it is wrapped into a Linear below.
        Dim value = New ExpansionJointValidation_Base(m_position, m_serviceContainer).GetAllowDecisiveLength(Nothing)

        Return Linear.Create(value, Linear.mm)

    End Function
End Class
