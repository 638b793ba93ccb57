' Handles one-piece bearings, which the base class skips, by validating cutting variants in their
' place. For such a bearing it asks the IHitSelection service for the variants covering the
' bearing range. It turns each variant into a BearingPartList and runs the inherited GetMessage on
' it, reporting an error if any variant yields a message. Multi-piece bearings fall through to the
' base checks.
Imports FentaVan.Extensions
Imports HIT.Contract
Imports HIT.Project

Public Class SelectionBearingValidation
    Inherits PositionBearingValidation

    Protected ReadOnly m_hitSelection As IHitSelection

    Public Sub New(serviceContainer As IServiceProvider, position As HitPosition)
        MyBase.New(serviceContainer, position)
        ' The selection service is required because every one-piece check depends on it.
        m_hitSelection = serviceContainer.GetService(Of IHitSelection)()
        If m_hitSelection Is Nothing Then Throw New ArgumentException("HitSelection is null")
    End Sub

    Public Overrides Function GetMessageX() As ValidatingMessage
        Dim bearingCase As HitBearingBase = m_position.Bearing.GetComponent(Of HitBearingBase)()
        If bearingCase IsNot Nothing AndAlso bearingCase.Piece = BearingPieceType.OnePiece Then
            '100521024, Case 3 红色警报: 无法计算出连续支撑方案
            If Not CheckCuttingVariants("x") Then
                Return New ValidatingMessage(IdErrorX2.ToString, GetStatus(Status.Error), My.Resources.NoContinuousBearingVariantCanBeCalculated)
            Else
                Return Nothing
            End If
        End If

        Return MyBase.GetMessageX()
    End Function

    Public Overrides Function GetMessageY() As ValidatingMessage
        Dim bearingCase As HitBearingBase = m_position.Bearing.GetComponent(Of HitBearingBase)()
        If bearingCase IsNot Nothing AndAlso bearingCase.Piece = BearingPieceType.OnePiece Then
            '100521024, 红色警报: 无法计算出连续支撑方案
            Dim range = GetBearingRange("y")
            ' A NaN range gives Nothing straight away. Otherwise both the "y" and "-y" variant
            ' sets must pass.
            If Not Double.IsNaN(range) AndAlso (Not CheckCuttingVariants("y") OrElse Not CheckCuttingVariants("-y")) Then
                Return New ValidatingMessage(IdErrorY2.ToString, GetStatus(Status.Error), My.Resources.NoContinuousBearingVariantCanBeCalculated)
            Else
                Return Nothing
            End If
        End If

        Return MyBase.GetMessageY()
    End Function

    Public Function CheckCuttingElements(cuttingElementVariant As IList(Of ICuttingElement)) As Boolean
        ' The range is the total length of all elements; 50 + 100 + 50 gives 200.
        Dim range = cuttingElementVariant.Sum(Function(element) element.Length)
        Return CheckCuttingElements(cuttingElementVariant, range)
    End Function

    Public Function CheckCuttingVariants(direction As String) As Boolean
        Dim range = GetBearingRange(direction)
        If Double.IsNaN(range) Then Return True

        Dim selectionVariants = m_hitSelection.GetHIT2CuttingVariants(range, direction)
        ' All returns True when the service offers no variants.
        Return selectionVariants.Select(Function(selectionVariant) selectionVariant).
            ToList().All(Function(cuttingElementVariant) CheckCuttingElements(cuttingElementVariant, range))
    End Function

    ''' <summary>
    ''' Non-bearing elements add their length to the gap x0. Each bearing takes the gap since the
    ''' previous bearing, or since the start, as its x0, and the gap then resets. Gap 20, bearing
    ''' 100, gap 30, bearing 80 gives (L 100, x0 20) and (L 80, x0 30). A trailing gap is not
    ''' recorded.
    ''' </summary>
    Protected Function CheckCuttingElements(cuttingElementVariant As IList(Of ICuttingElement), range As Double) As Boolean
        Dim bearingPartList = New BearingPartList()
        Dim x0 = 0.0
        For i = 0 To cuttingElementVariant.Count - 1
            Dim element = cuttingElementVariant(i)
            If element.ElementType = ECuttingElementType.Bearing Then
                Dim bearing = New BearingPart()
                bearing.L(LINEAR_UNIT) = element.Length
                bearing.x0(LINEAR_UNIT) = x0
                x0 = 0.0
                bearingPartList.Add(bearing)
            Else
                x0 += element.Length
            End If
        Next

        ' The message IDs are 0 because only whether a message exists matters. For a design code
        ' without "HIT2", GetMessage returns Nothing, so every variant passes.
        Return GetMessage(bearingPartList, range, 0, 0) Is Nothing
    End Function

    Protected Function GetBearingRange(direction As String) As Double
        ' Matching ignores case. An unknown direction gives NaN, which CheckCuttingVariants treats
        ' as passing.
        Select Case direction.ToLower()
            Case "x"
                Return GetBearingRangeX()
            Case "y", "-y"
                Return GetBearingRangeY()
        End Select

        Return Double.NaN
    End Function

End Class
