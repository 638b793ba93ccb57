' Checks whether Y-direction laying sections reach too far and, if so, returns the base class's
' warning message. GetMessage keeps only the sections whose Direction is "Y". It then picks a
' decisive length according to the position's geometry case. It compares that length with the
' allowed length, scaled by a case-dependent factor. Case3 and Case4 measure from the slab length
' L back to the earliest start, while Case5 measures from the latest end back to Lky.
Imports System.Drawing
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts
Imports SellaVia.Measurement

Public Class ExpansionJointValidation_Y
    Inherits ExpansionJointValidation_Base

    Public Sub New(position As HitPosition, serviceContainer As IServiceProvider)
        MyBase.New(position, serviceContainer)
    End Sub

    Public Overridable Function GetMessage(ByVal sections As IEnumerable(Of ILayingSection)) As IValidatingMessage
        ' Direction is matched ignoring case, so "y" counts too; with no Y sections no message is
        ' produced.
        Dim ySections = sections.Where(Function(n) String.Equals(n.Direction, "Y", StringComparison.InvariantCultureIgnoreCase))
        If ySections.Count = 0 Then
            Return Nothing
        End If

        Dim decisiveLength As Double = GetDecisiveLength(ySections)

        Dim allowFactor As Double = GetAllowDecisiveLengthFactor()

        Dim allowLength As Double = GetAllowDecisiveLength(ySections)

        ' The 0.001 tolerance absorbs rounding. For example, an allowed length of 4000 with factor
        ' 0.5 gives a limit of 2000.001, so 2000.0005 passes and 2001 is reported.
        If decisiveLength > allowLength * allowFactor + 0.001 Then
            Return MyBase.GetMessage(String.Format(My.Resources.TheTotalBearingLengthAlong, "Y"))
        End If

        Return Nothing
    End Function

#Region " 决定性边距， case 3~5， Y 向配筋 "
    ''' <summary>
    ''' Geometry cases other than Case3, Case4 and Case5 leave the decisive length at 0.
    ''' </summary>
    Private Function GetDecisiveLength(ByVal sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0

        Select Case m_position.Geometry.GeometryCase
        Case "Case3"
            decisiveLength = Get_DecisiveLength_Case_3(sections)
        Case "Case4"
            decisiveLength = Get_DecisiveLength_Case_4(sections)
        Case "Case5"
            decisiveLength = Get_DecisiveLength_Case_5(sections)
        End Select

        Return decisiveLength
    End Function

    ' 最小起点，暂时不考虑吊墩
    Private Function Get_DecisiveLength_Case_3(ByVal sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0

        If sections.Count > 0 Then
            ' Seeding with Double.MaxValue lets the first section's value win the first Math.Min.
            ' A section with no non-"FK" element contributes its bare start Y.
            Dim xStartPoint As Double = Double.MaxValue
            For Each section As ILayingSection In sections
                Dim firstElement = section.ElementList.Where(Function(n) n.Element.MainType <> "FK").FirstOrDefault
                Dim startLength As Double = 0.0
                If firstElement IsNot Nothing Then
                    startLength = firstElement.xStart
                End If
                ' For example, starts at Y 100 and 300 with first non-"FK" xStart 50 and 0 give
                ' min(150, 300) = 150. With L = 5000 the result is 4850.
                xStartPoint = Math.Min(xStartPoint, section.StartPoint.Y + startLength)
            Next
            Dim geo As Case3SlabGeometrie = m_position.Geometry.GetComponent(Of Case3SlabGeometrie)()
            decisiveLength = geo.L(Linear.mm) - xStartPoint
        End If

        Return decisiveLength
    End Function
    ''' <summary>
    ''' Same calculation as Case3, but the slab length comes from Case4SlabGeometrie.
    ''' </summary>
    Private Function Get_DecisiveLength_Case_4(ByVal sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0

        If sections.Count > 0 Then
            Dim xStartPoint As Double = Double.MaxValue
            For Each section As ILayingSection In sections
                Dim firstElement = section.ElementList.Where(Function(n) n.Element.MainType <> "FK").FirstOrDefault
                Dim startLength As Double = 0.0
                If firstElement IsNot Nothing Then
                    startLength = firstElement.xStart
                End If
                xStartPoint = Math.Min(xStartPoint, section.StartPoint.Y + startLength)
            Next
            Dim geo As Case4SlabGeometrie = m_position.Geometry.GetComponent(Of Case4SlabGeometrie)()
            decisiveLength = geo.L(Linear.mm) - xStartPoint
        End If

        Return decisiveLength
    End Function
    Private Function Get_DecisiveLength_Case_5(ByVal sections As IEnumerable(Of ILayingSection)) As Double
        Dim decisiveLength As Double = 0.0
        If sections.Count > 0 Then
            ' This mirrors Case3 on the far end: each section's trailing gap is subtracted from
            ' its end Y and the maximum is kept.
            Dim xEndPoint As Double = Double.MinValue
            For Each section As ILayingSection In sections
                Dim lastElement = section.ElementList.Where(Function(n) n.Element.MainType <> "FK").LastOrDefault
                Dim endLength As Double = 0.0
                If lastElement IsNot Nothing Then
                    endLength = section.Length - lastElement.xEnd
                End If
                ' For example, EndPoint.Y 4000, Length 3000 and last xEnd 2900 give a gap of 100,
                ' hence 3900. With Lky = 1000 the result is 2900.
                xEndPoint = Math.Max(xEndPoint, section.EndPoint.Y - endLength)
            Next
            Dim geo As Case5SlabGeometrie = m_position.Geometry.GetComponent(Of Case5SlabGeometrie)()
            decisiveLength = xEndPoint - geo.Lky(Linear.mm)
        End If

        Return decisiveLength
    End Function

    ''' <summary>
    ''' Case3 to Case5 halve the allowed length. The listed cases and any unlisted case keep factor
    ''' 1.0.
    ''' </summary>
    Private Function GetAllowDecisiveLengthFactor() As Double
        Dim allowFactor As Double = 1.0
        Select Case m_position.Geometry.GeometryCase
        Case "Case1_1", "Case1_2", "Case2", "Case6"
            allowFactor = 1.0
        Case "Case3", "Case4", "Case5"
            allowFactor = 0.5
        End Select

        Return allowFactor
    End Function
#End Region
End Class
