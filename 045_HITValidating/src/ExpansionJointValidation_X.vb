' Checks whether the laid elements in the X-direction sections span a longer bearing length than
' allowed, and returns a message from the base class when they do. GetMessage splits the sections
' by direction. It measures the decisive length from the X sections and takes the allowed length
' from GetAllowDecisiveLength. It scales that allowed length by a factor derived from the Y and -Y
' sections. Both the measurement and the factor branch on m_position.Geometry.GeometryCase, so a
' new geometry case must be handled in both Select blocks.
Imports System.Runtime.CompilerServices
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Validating.Extensions

Public Class ExpansionJointValidation_X
    Inherits ExpansionJointValidation_Base

#Region "Constructors"
    Public Sub New(position As HitPosition, serviceContainer As IServiceProvider)
        MyBase.New(position, serviceContainer)
    End Sub
#End Region

#Region "Methods"

#Region "GetMessage"
    Public Overridable Function GetMessage(sections As IEnumerable(Of ILayingSection)) As IValidatingMessage
        ' Direction is matched without regard to case. Without any X section there is nothing to
        ' measure, so no message is produced.
        Dim x_sections As IEnumerable(Of ILayingSection) = (From n In sections Where String.Equals(n.Direction, "X", StringComparison.InvariantCultureIgnoreCase))
        If x_sections.Count = 0 Then Return Nothing

        Dim decisiveLength As Double = GetDecisiveLength(x_sections)
        Dim alongY_sections As IEnumerable(Of ILayingSection) = (From n In sections
                                                                Where String.Equals(n.Direction, "Y", StringComparison.InvariantCultureIgnoreCase) Or
                                                                    String.Equals(n.Direction, "-Y", StringComparison.InvariantCultureIgnoreCase))
        ' The factor gets the Y and -Y sections together. For Case3 they are split again by
        ' direction.
        Dim decisiveLengthFactor As Double = GetAllowDecisiveLengthFactor(alongY_sections)
        Dim allowDecisiveLength As Double = GetAllowDecisiveLength(x_sections)


        ' The 0.001 tolerance stops rounding noise from raising a message. With allowed 2000 and
        ' factor 0.5, a decisive length of 1000.0005 passes but 1000.002 fails.
        If allowDecisiveLength * decisiveLengthFactor + 0.001 < decisiveLength Then
            Return MyBase.GetMessage(String.Format(My.Resources.Resources.TheTotalBearingLengthAlong, "X"))
        End If

        Return Nothing
    End Function
#End Region

#Region "GetDecisiveLength"
    Private Function GetDecisiveLength(sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0


        ' A geometry case not listed here leaves the decisive length at 0.
        Select Case m_position.Geometry.GeometryCase
            Case "Case1_1", "Case1_2", "Case2", "Case6"
                decisiveLength = GetDecisiveLength_Case_1_and_2_and_6(sections)
            Case "Case3"
                ' Case3 uses the slab width B in millimetres and ignores the sections entirely.
                decisiveLength = CType(m_position.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie).B(Linear.mm)
            Case "Case4"
                decisiveLength = GetDecisiveLength_Case_4(sections)
            Case "Case5"
                decisiveLength = GetDecisiveLength_Case_5(sections)
        End Select
        Return decisiveLength
    End Function

    ''' <summary>
    ''' Measures from the leftmost loaded start to the rightmost loaded end over all sections,
    ''' skipping elements whose MainType is "FK". Example: StartPoint.X 100, EndPoint.X 1100, Length
    ''' 1000, first element xStart 50, last xEnd 900 gives min 150, max 1100 - 100 = 1000, length
    ''' 850. A section without non-FK elements counts with its full extent.
    ''' </summary>
    Private Function GetDecisiveLength_Case_1_and_2_and_6(sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0
        ' Without this guard the MinValue and MaxValue seeds would be subtracted from each other.
        If sections.Count > 0 Then
            Dim min = Double.MaxValue
            Dim max = Double.MinValue

            For Each section In sections
                Dim startFirst = section.ElementList.Where(Function(n) n.Element.MainType <> "FK").FirstOrDefault()

                Dim startDefinedLoad As Double = 0.0
                If Not startFirst Is Nothing Then
                    startDefinedLoad = startFirst.xStart
                End If

                Dim endLast = section.ElementList.Where(Function(n) n.Element.MainType <> "FK").LastOrDefault()
                Dim endDefinedLoad As Double = 0.0
                If Not endLast Is Nothing Then
                    endDefinedLoad = section.Length - endLast.xEnd
                End If

                ' xStart is an offset from the section start, so it is added to the absolute
                ' StartPoint.X.
                min = Math.Min(min, section.StartPoint.X + startDefinedLoad)
                max = Math.Max(max, section.EndPoint.X - endDefinedLoad)
            Next
            decisiveLength = max - min
        End If

        Return decisiveLength
    End Function

    ''' <summary>
    ''' Case4 measures from the X origin up to the furthest loaded end, since no start minimum is
    ''' taken.
    ''' </summary>
    Private Function GetDecisiveLength_Case_4(sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0
        If sections.Count > 0 Then
            Dim max = Double.MinValue

            For Each section In sections
                Dim endLast = section.ElementList.Where(Function(n) n.Element.MainType <> "FK").LastOrDefault()
                Dim endDefinedLoad As Double = 0.0
                If Not endLast Is Nothing Then
                    endDefinedLoad = section.Length - endLast.xEnd
                End If
                max = Math.Max(max, section.EndPoint.X - endDefinedLoad)
            Next
            decisiveLength = max
        End If

        Return decisiveLength
    End Function

    ''' <summary>
    ''' Case5 measures from the nearest loaded start to the slab edge. That edge is width B minus
    ''' Lkx minus the insulating width, all in millimetres.
    ''' </summary>
    Private Function GetDecisiveLength_Case_5(sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0
        If sections.Count > 0 Then
            Dim min = Double.MaxValue

            For Each section In sections
                Dim startFirst = section.ElementList.Where(Function(n) n.Element.MainType <> "FK").FirstOrDefault()

                Dim startDefinedLoad As Double = 0.0
                If Not startFirst Is Nothing Then
                    startDefinedLoad = startFirst.xStart
                End If

                min = Math.Min(min, section.StartPoint.X + startDefinedLoad)
            Next
            Dim case5SlabGeo = CType(m_position.Geometry.GetComponent(Of Case5SlabGeometrie)(), Case5SlabGeometrie)

            ' The enum value itself serves as the insulating width in millimetres. HP is the
            ' default unless the general statements select SP.
            Dim Exw As Double = EInsulatingWidth.HP
            If m_position.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP Then
                Exw = EInsulatingWidth.SP
            End If
            decisiveLength = case5SlabGeo.B(Linear.mm) - case5SlabGeo.Lkx(Linear.mm) - min - Exw
        End If
        Return decisiveLength
    End Function
#End Region

#Region "GetAllowDecisiveLengthFactor"
    ''' <summary>
    ''' Defaults to 1.0. Case4 and Case5 always halve the allowed length, while Case3 decides from
    ''' the elements.
    ''' </summary>
    Private Function GetAllowDecisiveLengthFactor(sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLengthFactor As Double = 1.0
        Select Case m_position.Geometry.GeometryCase
            Case "Case1_1", "Case1_2", "Case2", "Case6"
                decisiveLengthFactor = 1.0
            Case "Case3"
                decisiveLengthFactor = GetAllowDecisiveLengthFactor_Case3(sections)
            Case "Case4", "Case5"
                decisiveLengthFactor = 0.5
        End Select

        Return decisiveLengthFactor
    End Function

    ''' <summary>
    ''' Returns 0.5 when any non-FK element in a Y or -Y section is not multiple in Y, otherwise
    ''' 1.0.
    ''' </summary>
    Private Function GetAllowDecisiveLengthFactor_Case3(sections As IEnumerable(Of ILayingSection)) As Double
        Dim factor As Double = 1.0

        Dim allY_minus_sections As IEnumerable(Of ILayingSection) = (From section In sections
                                                                     Where String.Equals(section.Direction, "Y", StringComparison.InvariantCultureIgnoreCase))

        Dim allY_multiple_element = From section In allY_minus_sections
                                    From element In section.ElementList
                                    Where Not element.Element.MainType.Equals("FK")
                                    Select element.Element

        Dim allMinusY_minus_sections As IEnumerable(Of ILayingSection) = (From section In sections
                                                                          Where String.Equals(section.Direction, "-Y", StringComparison.InvariantCultureIgnoreCase))

        Dim allMinusY_multiple_Element = From section In allMinusY_minus_sections
                                         From element In section.ElementList
                                         Where Not element.Element.MainType.Equals("FK")
                                         Select element.Element

        ' Union removes element objects that appear in both directions, so count_all is positive
        ' exactly when either directional count is.
        Dim allElements = allY_multiple_element.Union(allMinusY_multiple_Element)

        Dim count_all = allElements.Where(Function(element) element.IsMultipleY() = False).Count()

        Dim count_Y = allY_multiple_element.Where(Function(element) element.IsMultipleY() = False).Count()
        Dim count_MinusY = allMinusY_multiple_Element.Where(Function(element) element.IsMultipleY() = False).Count()

        ' With no Y or -Y sections every count is 0, and the factor stays 1.0.
        If (count_all > 0) AndAlso ((count_Y > 0) Or (count_MinusY > 0)) Then
            factor = 0.5
        End If

        Return factor
    End Function

#End Region

#End Region
End Class
