' Checks the margins around the bearing segments of a HIT position. A list of cutting elements
' becomes bearing parts, each carrying its gap to the previous concrete element. Touching parts
' are merged into groups, and each group's left and right margins (Al, Ar) are tested against
' limits derived from its length, the width B and the height h; under the "NL HIT2" code only a
' minimum length is tested. The constructor picks the check delegate and the default status from
' the design code. Check_HIT2_Bearing_Conflict runs merge, invokes the delegate per group, copies
' each group's Errors back to its parts and builds one message naming the failing parts.
Imports FentaVan.Extensions
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project

Public Class BearingValidation

    ''' <summary>
    ''' Tolerance added to every limit, so a margin exactly equal to its limit, or within 0.001 mm
    ''' above it, is not flagged.
    ''' </summary>
    Protected Const EPS As Double = 0.001
    ''' <summary>
    ''' Every length read or written here is in millimetres, so limits, margins and geometry compare
    ''' in one unit.
    ''' </summary>
    Private Shared ReadOnly LINEAR_UNIT As MeasurementUnit(Of Linear) = Linear.mm


    Private m_id As Integer = 0
    Private m_h As Double = 0
    Private m_b As Double = 0
    ''' <summary>
    ''' Factors on length (x1) and height (x2) in the margin limits. They stay 0 unless the design
    ''' code contains "HIT2", and at 0 each of those limits collapses to EPS, so any margin above
    ''' 0.001 mm fails.
    ''' </summary>
    Private m_x1 As Double = 0
    Private m_x2 As Double = 0

    ''' <summary>
    ''' Chosen once in the constructor; Check_HIT2_Bearing_Conflict calls it for every merged group.
    ''' </summary>
    Private m_checkMergeParts As CheckMergePartsDelegate
    ''' <summary>
    ''' Status requested for the conflict message before GetStatus may downgrade it: Warning for "NL
    ''' HIT2", Error otherwise.
    ''' </summary>
    Private m_defaultMessageStatus As Status
    Protected ReadOnly m_serviceContainer As IServiceProvider

    Sub New(ByVal serviceContainer As IServiceProvider, ByVal id As Integer, ByVal position As HitPosition)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        ' Height and width stay 0 when the geometry lacks the matching component, which makes the
        ' height limits equal to EPS.
        Dim heightComponent As hHitGeometry = position.Geometry.GetComponent(Of hHitGeometry)()
        If (heightComponent IsNot Nothing) Then
            m_h = heightComponent.h(LINEAR_UNIT)
        End If

        Dim bComponent As Case2SlabGeometrie = position.Geometry.GetComponent(Of Case2SlabGeometrie)()
        If (bComponent IsNot Nothing) Then
            m_b = bComponent.B(LINEAR_UNIT)
        End If


        If position.GeneralStatements.DesignCode.Contains("HIT2") Then
            m_x1 = 1
            m_x2 = 5
        End If

        ' An exact match is required here, whereas the HIT2 factors above only need the code to
        ' contain "HIT2", so "NL HIT2" gets both the factors and the NL check.
        If (String.Equals(position.GeneralStatements.DesignCode, "NL HIT2")) Then
            m_checkMergeParts = AddressOf Check_HIT2_MergedBearing_NL
            m_defaultMessageStatus = Status.Warning
        Else
            m_checkMergeParts = AddressOf Check_HIT2_MergedBearing
            m_defaultMessageStatus = Status.Error
        End If

        m_id = id
    End Sub

#Region "Methods"

    Public ReadOnly Property ID() As Integer
        Get
            Return m_id
        End Get
    End Property

    ''' <summary>
    ''' The Friend setters let code in the same assembly replace the geometry values; the checks
    ''' read m_b and m_h at call time, so a change takes effect on the next check.
    ''' </summary>
    Public Property B As Double
        Get
            Return m_b
        End Get
        Friend Set(value As Double)
            m_b = value
        End Set
    End Property

    Public Property H As Double
        Get
            Return m_h
        End Get
        Friend Set(value As Double)
            m_h = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the list is null or empty, or when no group fails; otherwise returns
    ''' one message whose text lists the failing parts as 1-based indices.
    ''' </summary>
    Public Function Check_HIT2_Bearing_Conflict(ByVal list As BearingPartList) As ValidatingMessage

        Dim conflictList = New List(Of Integer)
        Dim mergeList As New Dictionary(Of MergedBearingPart, List(Of Integer))
        Dim message As ValidatingMessage = Nothing

        If list IsNot Nothing AndAlso list.Count > 0 Then

            ' The width B is passed as the total run length: merge subtracts every gap and part
            ' length from it to get the last group's right margin.
            mergeList = merge(list, m_b)

            Dim bearings = New List(Of MergedBearingPart)(mergeList.Keys)

            For i As Integer = 0 To bearings.Count - 1
                Dim part = bearings(i)
                Dim IDs = mergeList.Item(part)

                ' NaN for the last group. Math.Min with NaN yields NaN, and Al > NaN is false, so
                ' a non-first check using it flags no advance error.
                Dim nextBearingL As Double = Double.NaN
                If i + 1 < bearings.Count Then
                    nextBearingL = bearings(i + 1).L.Value(LINEAR_UNIT)
                End If
                ' A group is first if it holds part index 0 and last if it holds the final index;
                ' a single group holding both gets the half limits on both sides.
                m_checkMergeParts.Invoke(part, m_x1, m_x2, m_h, m_b, nextBearingL, IDs.Contains(0), IDs.Contains(list.Count - 1), IDs, conflictList)

                ' All parts in a group share the group's Errors object, so each reports the same
                ' result.
                For Each index As Integer In IDs
                    list(index).Errors = part.Errors
                Next

            Next

        End If

        ' Example: if the resource text ends with ":" and groups {0,1} and {2} fail, the text ends
        ' ": (1; 2), 3".
        If conflictList IsNot Nothing AndAlso conflictList.Count > 0 AndAlso mergeList IsNot Nothing AndAlso mergeList.Keys.Count > 0 Then

            message = New ValidatingMessage(m_id.ToString(), GetStatus(m_defaultMessageStatus), My.Resources.TheMarginAroundTheFollowingBearingsAreInco)

            Dim bearingsError = New List(Of MergedBearingPart)(mergeList.Keys)

            For Each part In bearingsError
                If Not part.Errors.IsOk Then
                    Dim IDs = mergeList(part)

                    ' Separates groups with ", " except right after the resource text's trailing
                    ' colon.
                    If Not message.Text.Trim().EndsWith(":") Then
                        message.Text &= ", "
                    End If

                    ' A group of several parts is wrapped in parentheses, with its numbers joined
                    ' by "; ".
                    If IDs.Count > 1 Then
                        message.Text &= " ("
                    End If

                    For Each index As Integer In IDs
                        If Not message.Text.Trim().EndsWith("(") AndAlso Not message.Text.Trim().EndsWith(":") AndAlso Not message.Text.Trim().EndsWith(",") Then
                            message.Text &= "; "
                        End If
                        message.Text &= (index + 1).ToString()
                    Next

                    If IDs.Count > 1 Then
                        message.Text &= ")"
                    End If

                End If
            Next

        End If

        Return message
    End Function


    ''' <summary>
    ''' Flags are written to part.Errors; the indices of a failing group are added without
    ''' duplicates to the last list.
    ''' </summary>
    Private Delegate Sub CheckMergePartsDelegate(ByVal part As MergedBearingPart,
                                                 ByVal x1 As Double, ByVal x2 As Double, ByVal height As Double, ByVal width As Double,
                                                 ByVal nextBearingLength As Double,
                                                 ByVal isFirst As Boolean, ByVal isLast As Boolean,
                                                 ByVal IDs As List(Of Integer), ByVal list As List(Of Integer))

    ''' <summary>
    ''' Margins at the run's ends get half limits; margins between two groups use the full limit,
    ''' since the gap is shared with the neighbour.
    ''' </summary>
    Private Sub Check_HIT2_MergedBearing(ByVal part As MergedBearingPart, ByVal x1 As Double, ByVal x2 As Double,
                                         ByVal height As Double, ByVal width As Double, ByVal nextBearingLength As Double,
                                         ByVal isFirst As Boolean, ByVal isLast As Boolean,
                                         ByVal IDs As List(Of Integer), ByVal list As List(Of Integer))
        Dim l As Double = part.L.Value(LINEAR_UNIT)
        Dim Al As Double = part.Al.Value(LINEAR_UNIT)
        Dim Ar As Double = part.Ar.Value(LINEAR_UNIT)

        ' Example for a first group with l = 400, B = 800, h = 200, x1 = 1, x2 = 5: the advance
        ' limit is min(200, max(100, 120)) + EPS = 120.001, the length limit is 200.001 and the
        ' height limit is 500.001; Al = 130 fails only the advance check.
        If (isFirst) Then
            'check advance left
            Dim value As Double = 0.5 * l
            Dim valueByWidth As Double = Math.Max(0.125 * width, 120)
            Dim result As Double = Math.Min(value, System.Math.Min(value, valueByWidth)) + EPS

            part.Errors.IsAdvLeftError = (Al > result)
            If part.Errors.IsAdvLeftError Then
                part.Errors.AdvLeftErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Left
            result = 0.5 * x1 * l + EPS
            part.Errors.IsLeftError = (Al > result)
            If part.Errors.IsLeftError Then
                part.Errors.LeftErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Height Left
            result = 0.5 * x2 * height + EPS
            part.Errors.IsHeightLeftError = (Al > result)
            If part.Errors.IsHeightLeftError Then
                part.Errors.HeightLeftErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If
        Else
            'check advance left
            Dim value As Double = 0.5 * 2 * Math.Min(l, nextBearingLength)
            Dim valueByWidth As Double = Math.Max(2.0 * 0.125 * width, 120 * 2)
            Dim result As Double = Math.Min(value, System.Math.Min(value, valueByWidth)) + EPS

            part.Errors.IsAdvLeftError = (Al > result)
            If part.Errors.IsAdvLeftError Then
                part.Errors.AdvLeftErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Left
            result = x1 * l + EPS
            part.Errors.IsLeftError = (Al > result)
            If part.Errors.IsLeftError Then
                part.Errors.LeftErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Height Left
            result = x2 * height + EPS
            part.Errors.IsHeightLeftError = (Al > result)
            If part.Errors.IsHeightLeftError Then
                part.Errors.HeightLeftErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If
        End If

        ' The right side repeats the left-side rules with Ar in place of Al; each side sets its
        ' own flags and maximum.
        If (isLast) Then
            'check advance right
            Dim value As Double = 0.5 * l
            Dim valueByWidth As Double = Math.Max(0.125 * width, 120)
            Dim minValue As Double = Math.Min(value, System.Math.Min(value, valueByWidth))

            Dim result As Double = minValue + EPS

            part.Errors.IsAdvRightError = (Ar > result)
            If part.Errors.IsAdvRightError Then
                part.Errors.AdvRightErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Right
            result = 0.5 * x1 * l + EPS
            part.Errors.IsRightError = (Ar > result)
            If part.Errors.IsRightError Then
                part.Errors.RightErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Height Right
            result = 0.5 * x2 * height + EPS
            part.Errors.IsHeightRightError = (Ar > result)
            If part.Errors.IsHeightRightError Then
                part.Errors.HeightRightErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If
        Else
            'check advance right
            Dim value As Double = 0.5 * 2 * Math.Min(l, nextBearingLength)
            Dim valueByWidth As Double = Math.Max(2.0 * 0.125 * width, 120 * 2)

            Dim result As Double = Math.Min(value, System.Math.Min(value, valueByWidth)) + EPS

            part.Errors.IsAdvRightError = (Ar > result)
            If part.Errors.IsAdvRightError Then
                part.Errors.AdvRightErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Right
            result = x1 * l + EPS
            part.Errors.IsRightError = (Ar > result)
            If part.Errors.IsRightError Then
                part.Errors.RightErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If

            'Check Height Right
            result = x2 * height + EPS
            part.Errors.IsHeightRightError = (Ar > result)
            If part.Errors.IsHeightRightError Then
                part.Errors.HeightRightErrorMax.Value(LINEAR_UNIT) = result
                AddAll(list, IDs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets only the length flag; the margin flags on part.Errors are left untouched.
    ''' </summary>
    Private Sub Check_HIT2_MergedBearing_NL(ByVal part As MergedBearingPart, ByVal x1 As Double, ByVal x2 As Double,
                                         ByVal height As Double, ByVal width As Double, ByVal nextBearingLength As Double,
                                         ByVal isFirst As Boolean, ByVal isLast As Boolean,
                                         ByVal IDs As List(Of Integer), ByVal list As List(Of Integer))
        Dim l As Double = part.L.Value(LINEAR_UNIT)
        Dim Al As Double = part.Al.Value(LINEAR_UNIT)
        Dim Ar As Double = part.Ar.Value(LINEAR_UNIT)

        Dim halfB As Double = width / 2
        Dim oneDecimetre As Double = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(0.1, Linear.m,
                                                                                                    LINEAR_UNIT)
        ' Converts 1 m into millimetres (1000) as the minimum group length; a shorter group
        ' records that minimum and joins the conflict list.
        Dim oneMetre As Double = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(1.0, Linear.m,
                                                                                                LINEAR_UNIT)
        'B.10.2.1.3   Kop
        'L ≥ 1,0m (not the kop length)
        part.Errors.IsLengthError = (l < oneMetre)
        If (part.Errors.IsLengthError) Then
            part.Errors.LengthErrorMin.Value(LINEAR_UNIT) = oneMetre
            AddAll(list, IDs)
        End If
    End Sub

    ''' <summary>
    ''' Concrete elements become bearing parts; the other elements only add to the gap before the
    ''' next concrete one. Example: gap 50, concrete 300, concrete 200, gap 100, concrete 400 give
    ''' parts (x0 50, l 300), (x0 0, l 200) and (x0 100, l 400).
    ''' </summary>
    Public Function convert(ByVal cuttingElementVariant As IList(Of ICuttingElement)) As BearingPartList

        Dim list As New BearingPartList()

        Dim pos As Double = 0

        For i = 0 To cuttingElementVariant.Count - 1
            Dim cuttingElement = cuttingElementVariant.Item(i)
            If (cuttingElement.ElementType = ECuttingElementType.Concrete) Then
                Dim point As New BearingPart()
                point.l(LINEAR_UNIT) = cuttingElement.Length
                point.x0(LINEAR_UNIT) = pos

                ' Resets after each concrete element, so x0 is the gap since the previous concrete
                ' part and not a position along the run.
                pos = 0

                list.Add(point)
            Else
                ' Consecutive non-concrete elements add up into one gap, and any that trail the
                ' last concrete element create no part.
                pos += cuttingElement.Length
            End If
        Next

        Return list
    End Function

    ''' <summary>
    ''' Groups parts that touch (x0 = 0) with the previous group and maps each group to its part
    ''' indices. The list must not be empty, since the last group's right margin is set after the
    ''' loop.
    ''' </summary>
    Protected Function merge(ByVal list As BearingPartList, ByVal l As Double) As Dictionary(Of MergedBearingPart, List(Of Integer))

        Dim result As New Dictionary(Of MergedBearingPart, List(Of Integer))

        Dim lastPart As MergedBearingPart = Nothing
        Dim remaining As Double = l

        For i As Integer = 0 To list.Count - 1
            Dim part As BearingPart = list.Item(i)
            Dim mergedPart As MergedBearingPart = Nothing

            ' The first part always opens a group even if its x0 is 0. The comparison with 0 is
            ' exact, so a tiny gap still starts a new group.
            If part.x0(Linear.mm) <> 0 OrElse result.Keys.Count = 0 Then
                mergedPart = New MergedBearingPart()
                mergedPart.Add(part)
                result.Add(mergedPart, New List(Of Integer))

                ' The gap before a new group becomes the previous group's right margin.
                If lastPart IsNot Nothing Then
                    lastPart.Ar.Value(LINEAR_UNIT) = part.x0(LINEAR_UNIT)
                End If
            Else
                mergedPart = lastPart
                lastPart.Add(part)
            End If

            If mergedPart IsNot Nothing Then
                result.Item(mergedPart).Add(i)

                ' Example with l = 1200 and the three parts from convert: 1200 − (50 + 300) − (0 +
                ' 200) − (100 + 400) = 150.
                remaining -= part.x0(LINEAR_UNIT) + part.l(LINEAR_UNIT)
            End If

            lastPart = mergedPart
        Next
        ' Whatever length remains after every gap and part becomes the last group's right margin,
        ' negative if the parts exceed l.
        lastPart.Ar.Value(LINEAR_UNIT) = remaining

        Return result
    End Function

    ''' <summary>
    ''' Appends only values not yet in the list, keeping first-seen order, so a group failing
    ''' several checks is listed once.
    ''' </summary>
    Protected Sub AddAll(ByVal list As List(Of Integer), ByVal values As IEnumerable(Of Integer))
        For Each value In values
            If Not list.Contains(value) Then
                list.Add(value)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Only Error can be downgraded; Warning and any other status pass through unchanged.
    ''' </summary>
    Protected Function GetStatus(ByVal intentionalStatus As Status) As Status
        Dim plusService = m_serviceContainer.GetService(Of IPlusService)()

        ' The downgrade needs an IPlusService registered in the provider that is both enabled and
        ' set to treat errors as warnings.
        If intentionalStatus = Status.Error AndAlso plusService IsNot Nothing AndAlso plusService.Enabled AndAlso plusService.IsErrorAsWarning Then
            Return Status.Warning
        Else
            Return intentionalStatus
        End If
    End Function
#End Region

End Class
