' Validates the bearing layout of one position in the X and Y directions and returns a warning
' message or Nothing. The position's geometry component gives the bearing range, and its bearing
' component gives the list of bearing parts. Both feed GetMessage, which merges the parts, checks
' each merged group against the design-code rules and copies the group's errors back onto its
' original parts. It raises a warning when any merged part overhangs by more than 30 cm on either
' side. All of this runs only when the design code contains "HIT2"; otherwise the result is
' Nothing.
Imports SellaVia.Measurement
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Project

Public Class PositionBearingValidation
    Inherits AbstractBearingValidationCore
    Implements IBearingValidationCore

    Protected ReadOnly m_position As HitPosition

    Public Sub New(serviceContainer As IServiceProvider, position As HitPosition)
        MyBase.New(serviceContainer)
        ' Every other method dereferences m_position, so a missing position is rejected here.
        If position Is Nothing Then Throw New ArgumentNullException("position")
        m_position = position
    End Sub

    ''' <summary>
    ''' Message IDs reported by this direction; GetMessage uses the first one for its warning.
    ''' </summary>
    Public Property IdErrorX1 As Integer
    Public Property IdErrorY1 As Integer

    Public Property IdErrorX2 As Integer
    Public Property IdErrorY2 As Integer

    Public Overridable Function GetMessageX() As ValidatingMessage Implements IBearingValidationCore.GetMessageX
        ' The range passed here is NaN when the position has no slab geometry.
        Return GetMessage(GetBearingPartListX(), GetBearingRangeX, IdErrorX1, IdErrorX2) '100806027
    End Function

    Public Overridable Function GetMessageY() As ValidatingMessage Implements IBearingValidationCore.GetMessageY
        Return GetMessage(GetBearingPartListY(), GetBearingRangeY, IdErrorY1, IdErrorY2) '100806022
    End Function

    ''' <summary>
    ''' Select Case True takes the first matching TypeOf branch. Only case-5 geometry shortens the
    ''' range: with B = 300 and Lkx = 40 it returns 260. Every other geometry returns B unchanged.
    ''' </summary>
    Public Function GetBearingRangeX() As Double
        Dim caseGeometry As Case2SlabGeometrie = m_Position.Geometry.GetComponent(Of Case2SlabGeometrie)()
        If caseGeometry Is Nothing Then Return Double.NaN

        Select Case True
            Case TypeOf caseGeometry Is Case3SlabGeometrie
                Return caseGeometry.B(LINEAR_UNIT)
            Case TypeOf caseGeometry Is Case4SlabGeometrie
                Return caseGeometry.B(LINEAR_UNIT)
            Case TypeOf caseGeometry Is Case5SlabGeometrie 'Case 5 In X direction: b-L_kx
                Return caseGeometry.B(LINEAR_UNIT) - CType(caseGeometry, Case5SlabGeometrie).Lkx(LINEAR_UNIT)
            Case Else
                Return caseGeometry.B(LINEAR_UNIT)
        End Select
    End Function

    ''' <summary>
    ''' Cases 3 and 5 subtract a length from L; with L = 500 and Lky = 60, case 5 gives 440.
    ''' Geometries outside cases 3 to 5 give NaN rather than L.
    ''' </summary>
    Public Function GetBearingRangeY() As Double
        Dim caseGeometry As Case2SlabGeometrie = m_position.Geometry.GetComponent(Of Case2SlabGeometrie)()
        If caseGeometry Is Nothing Then Return Double.NaN

        Select Case True
            Case TypeOf caseGeometry Is Case3SlabGeometrie 'Case 3 In Y direction: L-L_ky
                Return caseGeometry.L(LINEAR_UNIT) - CType(caseGeometry, Case3SlabGeometrie).Lk(LINEAR_UNIT)
            Case TypeOf caseGeometry Is Case4SlabGeometrie 'Case 4 In Y direction: L
                Return caseGeometry.L(LINEAR_UNIT)
            Case TypeOf caseGeometry Is Case5SlabGeometrie 'Case 5 In Y direction: L-L_ky
                Return caseGeometry.L(LINEAR_UNIT) - CType(caseGeometry, Case5SlabGeometrie).Lky(LINEAR_UNIT)
            Case Else
                Return Double.NaN
        End Select
    End Function

    Public Function GetBearingPartListX() As BearingPartList
        Dim bearingCase As HitBearingBase = m_position.Bearing.GetComponent(Of HitBearingBase)()
        ' A one-piece bearing has no part list to check here, so GetMessage produces no message
        ' for it. SelectionBearingValidation handles that case through cutting variants.
        If bearingCase Is Nothing OrElse bearingCase.Piece = BearingPieceType.OnePiece Then
            Return Nothing
        End If

        ' Cases 2 to 6 all supply their X parts; any other bearing type yields Nothing.
        Select Case True
            Case TypeOf bearingCase Is HitBearingCase6
                Return bearingCase.XBearingParts
            Case TypeOf bearingCase Is HitBearingCase5
                Return bearingCase.XBearingParts
            Case TypeOf bearingCase Is HitBearingCase4
                Return bearingCase.XBearingParts
            Case TypeOf bearingCase Is HitBearingCase3
                Return bearingCase.XBearingParts
            Case TypeOf bearingCase Is HitBearingCase2
                Return bearingCase.XBearingParts
            Case Else
                Return Nothing
        End Select
    End Function

    Public Function GetBearingPartListY() As BearingPartList
        Dim bearingCase As HitBearingBase = m_position.Bearing.GetComponent(Of HitBearingBase)()
        If bearingCase Is Nothing OrElse bearingCase.Piece = BearingPieceType.OnePiece Then
            Return Nothing
        End If

        ' Only cases 3 to 5 have Y parts. Case 3 builds a new list rather than returning its own.
        Select Case True
            Case TypeOf bearingCase Is HitBearingCase5
                Return CType(bearingCase, HitBearingCase5).YBearingParts
            Case TypeOf bearingCase Is HitBearingCase4
                Return CType(bearingCase, HitBearingCase4).YBearingParts
            Case TypeOf bearingCase Is HitBearingCase3
                Dim prototype = CType(bearingCase, HitBearingCase3).YBearingParts
                Dim result = New BearingPartList
                For i = 0 To prototype.Count - 1
                    ' Wrapping the first part as BearingPartCase3FirstY lets it carry the slab's
                    ' Lk. The other parts keep their data behind a plain BearingPartWrapper.
                    If i = 0 Then '100521024, Case 3, only the first bearing needs special treatment.
                        Dim newBearingPart = New BearingPartCase3FirstY(prototype(i))
                        ' This is the same Lk that GetBearingRangeY subtracts from L for case 3.
                        newBearingPart.Lk(LINEAR_UNIT) = m_Position.Geometry.GetComponentObject(Of Case3SlabGeometrie)().Lk(LINEAR_UNIT)
                        result.Add(newBearingPart)
                    Else
                        result.Add(New BearingPartWrapper(prototype(i)))
                    End If
                Next i
                Return result
            Case Else
                Return Nothing
        End Select
    End Function

    '取得梁的高度
    Public Function GetSlabHeight() As Double
        ' NaN when the position has no height geometry; the value is passed on to the merged-part
        ' checks.
        Dim Geometry As hHitGeometry = m_Position.Geometry.GetComponent(Of hHitGeometry)
        If Geometry Is Nothing Then
            Return Double.NaN
        Else
            Return Geometry.h(LINEAR_UNIT)
        End If
    End Function

    Protected Function GetFactorHeight() As Double
        ' Gives 5 for any design code containing "HIT2" and 0 otherwise. GetMessage calls it only
        ' inside its HIT2 branch.
        Return CDbl(IIf(m_Position.GeneralStatements.DesignCode.Contains("HIT2"), 5, 0))
    End Function

    Protected Function GetFactorLength() As Double
        Return CDbl(IIf(m_Position.GeneralStatements.DesignCode.Contains("HIT2"), 1, 0))
    End Function

    Protected Function GetDefaultStatus() As Status
        ' Only the exact code "NL HIT2" downgrades to a warning; every other code, including other
        ' HIT2 variants, gives an error.
        Return CType(IIf(String.Equals(m_Position.GeneralStatements.DesignCode, "NL HIT2"), Status.Warning, Status.Error), Status)
    End Function

    Protected Sub CheckMergeParts(part As MergedBearingPart, factorlength As Double, factorHeight As Double,
                                  h As Double, range As Double, previouseBearingLength As Double, nextBearingLength As Double,
                                  isFirst As Boolean, isLast As Boolean, IDs As List(Of Integer), list As List(Of Integer))
        ' The NL check is given no previous-bearing length, only the next one.
        If String.Equals(m_Position.GeneralStatements.DesignCode, "NL HIT2") Then
            Check_HIT2_MergedBearing_NL(part, factorlength, factorHeight, h, range, nextBearingLength, isFirst, isLast, IDs, list)
        Else
            Check_HIT2_MergedBearing(part, factorlength, factorHeight, h, range, previouseBearingLength, nextBearingLength, isFirst, isLast, IDs, list)
        End If
    End Sub

#Region "Common"
    Protected Function GetMessage(list As BearingPartList, range As Double, errorId1 As Integer, errorId2 As Integer) As ValidatingMessage
        ' errs maps each merged part to the indices of the original parts it covers; errIDs
        ' collects the IDs produced by the checks.
        Dim errIDs As New List(Of Integer)
        Dim errs = New Dictionary(Of MergedBearingPart, List(Of Integer))

        Dim msg As ValidatingMessage = Nothing
        Dim EstimateError = False

        If m_Position.GeneralStatements.DesignCode.Contains("HIT2") Then
            If list IsNot Nothing AndAlso list.Count > 0 Then
                Dim factorlength = GetFactorLength()
                Dim factorHeight = GetFactorHeight()
                Dim h = GetSlabHeight() 'The slab height

                errs = merge(list, range)

                ' The keys are copied into a list so that each merged part can look up its
                ' neighbours by position, in the dictionary's enumeration order. At either end the
                ' neighbour length stays NaN.
                Dim keys = New List(Of MergedBearingPart)(errs.Keys)
                For i = 0 To keys.Count - 1
                    Dim key = keys(i)

                    Dim val = errs(key)
                    Dim previouseBearingLength = Double.NaN
                    If i - 1 >= 0 Then
                        previouseBearingLength = keys(i - 1).L(LINEAR_UNIT)
                    End If
                    Dim nextBearingLength = Double.NaN
                    If i + 1 < keys.Count Then
                        nextBearingLength = keys(i + 1).L(LINEAR_UNIT)
                    End If
                    ' isFirst and isLast come from whether the group covers the first or last
                    ' original index. With four parts, a group of indices {2, 3} gets isLast =
                    ' True.
                    CheckMergeParts(key, factorlength, factorHeight, h, range, previouseBearingLength, nextBearingLength, val.Contains(0), val.Contains(list.Count - 1), val, errIDs)

                    ' Each original part in the group receives the merged part's errors.
                    For Each Index As Integer In val
                        list(Index).Errors = key.Errors
                    Next
                Next

            End If

            ' If there is no list, errs stays empty and no warning arises. One merged part with Al
            ' = 35 cm is enough to set the flag.
            For Each pair In errs
                EstimateError = EstimateError OrElse pair.Key.Al(Linear.cm) > 30 OrElse pair.Key.Ar(Linear.cm) > 30
            Next

            If EstimateError Then
                ' The status is always Warning here, whatever GetDefaultStatus would give.
                msg = New ValidatingMessage(errorId1.ToString, Status.Warning, GetModifiedLoadTransferText())
            End If

        End If

        Return msg
    End Function

    Protected Function GetModifiedLoadTransferText() As String
        ' Only "NL HIT2" gets its own text; every other code shares the default.
        Select Case m_Position.GeneralStatements.DesignCode
            Case "NL HIT2"
                Return My.Resources.BearingValidation_ModifiedLoadTransfer_NL
            Case Else
                Return My.Resources.BearingValidation_ModifiedLoadTransfer_Default
        End Select
    End Function

#End Region

End Class
