' Builds candidate layouts that fill a given length with 1000, 500 and 250 long elements plus
' infill pieces, then picks the one with the lowest load factor. GetElementList fills the shared
' fields listVarI, listVarII and listVarIII with different infill arrangements and inserts the HT
' pieces from HTElements that fall inside Geo. GetMinLoadFactorList then scores those lists with
' SetLoadFactor and filters them through IsCuttingVariantAllow. GetHIT2CuttingVariants reuses the
' same fields to return every built variant instead of one. Because the variants and
' _MinInfillsLength live in fields, calls on one instance overwrite each other's results, and Geo
' must be set whenever HTElements is set.
Imports HIT.Contract
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports HIT.Project
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions

Public Class HIT2CuttingOptimizationStrategy
#Region "class variable(Fields)"
    ''' <summary>
    ''' Remainder below which GetElementList trades one element back into the infill. GetElementList
    ''' overwrites it with X/2 or 40 for small remainders, and that value stays in the field for
    ''' later calls.
    ''' </summary>
    Private _MinInfillsLength As Double = 60
    Private listVarI As IList(Of ICuttingElement)
    Private listVarII As IList(Of ICuttingElement)
    Private listVarIII As IList(Of ICuttingElement)
    ''' <summary>
    ''' True only while GetHIT2CuttingVariants runs. It makes IsCuttingVariantAllow accept every
    ''' variant, so all of them are kept.
    ''' </summary>
    Private _IsGetHIT2CuttingVariants As Boolean = False
    Private _valtionService As IValidatingController = Nothing
    Private _viewController As IViewController = Nothing
    ''' <summary>
    ''' HT pieces to place into the layouts. Only those whose midpoint lies within Geo, with a 0.1
    ''' tolerance, are subtracted from the length and inserted.
    ''' </summary>
    Private _HTElements As List(Of ISelectableHitElement)
    ''' <summary>
    ''' Start and end of the range being filled. It is read whenever HTElements is not Nothing.
    ''' </summary>
    Private _Geo As StartEndValue
#End Region
#Region "Read/Write Properties"
    ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    Public Property MinInfillsLength() As Double
        Get
            Return _MinInfillsLength
        End Get
        Set(ByVal value As Double)
            _MinInfillsLength = value
        End Set
    End Property
    Public Property HTElements() As List(Of ISelectableHitElement)
        Get
            Return _HTElements
        End Get
        Set(ByVal value As List(Of ISelectableHitElement))
            _HTElements = value
        End Set
    End Property

    Public Property Geo() As StartEndValue
        Get
            Return _Geo
        End Get
        Set(ByVal value As StartEndValue)
            _Geo = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Get a list of CutOptElement
    ''' </summary>
    ''' <param name="n100"></param>
    ''' <param name="n50"></param>
    ''' <param name="n25"></param>
    ''' <param name="direction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetElementBaseList(ByVal n100 As Integer, _
                                               ByVal n50 As Integer, _
                                               ByVal n25 As Integer, _
                                               ByVal direction As String) _
                                               As IList(Of ICuttingElement)

        ' Elements are added largest first, so (1, 1, 2) gives 1000, 500, 250, 250. The callers
        ' then insert infills by index into this order.
        Dim listEl As New List(Of ICuttingElement)

        For i As Integer = 1 To n100
            listEl.Add(New CutOptElement(1000, direction))
        Next
        For i As Integer = 1 To n50
            listEl.Add(New CutOptElement(500, direction))
        Next
        For i As Integer = 1 To n25
            listEl.Add(New CutOptElement(250, direction))
        Next

        Return listEl
    End Function
    ''' <summary>
    ''' Returns the largest load factor among plain elements, never below 1.0, and stores each
    ''' element's own factor on it. A factor is the span an element carries (its length plus the
    ''' unsupported lengths beside it) divided by its length. For example, a 500 element with 50
    ''' free on the left and none on the right gets (50 + 0 + 500) / 500 = 1.1.
    ''' </summary>
    Private Function SetLoadFactor(ByVal list As IList(Of ICuttingElement)) As Double
        Dim LF As Double = 1.0
        For i As Integer = 0 To list.Count - 1
            ' just Element
            If TypeOf list(i) Is CutOptInfills = False And _
                TypeOf list(i) Is CutOptHT = False And _
                TypeOf list(i) Is CutOptAirGab = False Then
                Dim lfree1 As Double = GetNotSupportingLengthLeft(list, list(i))
                Dim lfree2 As Double = GetNotSupportingLengthRight(list, list(i))

                ' Free spans totalling 0.1 or less are ignored and leave that element's stored
                ' factor untouched.
                If lfree1 + lfree2 > 0.1 Then
                    DirectCast(list(i), CutOptElement).LoadFactor = (lfree1 + lfree2 + list(i).Length) / list(i).Length
                    LF = Math.Max(LF, DirectCast(list(i), CutOptElement).LoadFactor)
                End If
            End If
        Next
        Return LF
    End Function

    ''' <summary>
    ''' Sums the infill, HT and air-gap lengths directly left of the element, up to the next plain
    ''' element. If such an element closes the run, the run is shared by both neighbours and halved;
    ''' a run reaching the list start is carried in full. For example, [F100, E500] gives 100, while
    ''' [E, F100, E500] gives 50 for the last element.
    ''' </summary>
    Private Function GetNotSupportingLengthLeft(ByVal list As IList(Of ICuttingElement), _
                                                ByVal element As ICuttingElement) As Double
        Dim index As Integer = list.IndexOf(element)
        ' Index 0 has nothing to its left, and -1 (element not found) also returns 0.
        If index < 1 Then
            Return 0
        Else
            ' Add infills or Ht to the standing length
            Dim length As Double = 0
            Dim MaySupport As Boolean = False
            For i As Integer = index - 1 To 0 Step -1
                If TypeOf list(i) Is CutOptInfills Or _
                     TypeOf list(i) Is CutOptHT Or _
                     TypeOf list(i) Is CutOptAirGab Then
                    length += list(i).Length
                Else
                    MaySupport = True
                    Exit For
                End If
            Next

            If MaySupport Then
                length /= 2
            End If

            Return length
        End If
    End Function

    ''' <summary>
    ''' Mirror of the left side: the run to the right is halved when another plain element closes it
    ''' and carried in full when it reaches the list end.
    ''' </summary>
    Private Function GetNotSupportingLengthRight(ByVal list As IList(Of ICuttingElement), _
            ByVal element As ICuttingElement) As Double
        Dim index As Integer = list.IndexOf(element)
        ' The last element, or an element not found, has no right-hand run.
        If index < 0 Or index >= list.Count - 1 Then
            Return 0
        Else
            ' Add infills or Ht to the standing length
            Dim length As Double = 0
            Dim MaySupport As Boolean = False
            For i As Integer = index + 1 To list.Count - 1
                If TypeOf list(i) Is CutOptInfills Or _
                   TypeOf list(i) Is CutOptHT Or _
                   TypeOf list(i) Is CutOptAirGab Then
                    length += list(i).Length
                Else
                    MaySupport = True
                    Exit For
                End If
            Next

            If MaySupport Then
                length /= 2
            End If

            Return length
        End If
    End Function

    ''' <summary>
    ''' Get element List for CuttingOptimization or ElementLappingOptimization with special rule for Infills
    ''' </summary>
    ''' <param name="length"></param>
    ''' <param name="ElementsCuttingWasteOptimization"></param>
    ''' <param name="HIT2_100"></param>
    ''' <param name="HIT2_50"></param>
    ''' <param name="HIT2_25"></param>
    ''' <param name="HIT2_Infills"></param>
    ''' <param name="direction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElementList(ByVal length As Double, _
        ByVal ElementsCuttingWasteOptimization As EElementsCuttingWasteOptimization, _
        ByVal HIT2_100 As Boolean, _
        ByVal HIT2_50 As Boolean, _
        ByVal HIT2_25 As Boolean, _
        ByVal HIT2_Infills As Boolean, _
        ByVal direction As String) As IList(Of ICuttingElement)

        ' Same as the filtered overload with no filters, so every layout passes the filter check.
        Return GetElementList(length, ElementsCuttingWasteOptimization, HIT2_100, HIT2_50, HIT2_25, HIT2_Infills, direction, Nothing)

    End Function

    Public Function GetElementList(ByVal length As Double, _
           ByVal ElementsCuttingWasteOptimization As EElementsCuttingWasteOptimization, _
           ByVal HIT2_100 As Boolean, _
           ByVal HIT2_50 As Boolean, _
           ByVal HIT2_25 As Boolean, _
           ByVal HIT2_Infills As Boolean, _
           ByVal direction As String, _
           ByVal filters As IList(Of String)) As IList(Of ICuttingElement)

        Dim n100 As Integer = 0, n50 As Integer = 0, n25 As Integer = 0, MinLength As Double
        Dim X As Double = length
        ' HT lengths are removed first because InsertSpecialElements later inserts those same
        ' pieces into the layouts. For example, length 3000 with one 100-long HT inside Geo leaves
        ' X = 2900 for elements and infills.
        Dim DeltaX As Double = GetDeltaLengthSpecialElements()
        X -= DeltaX
        ' Clears the variants from a previous call so GetMinLoadFactorList only sees this call's
        ' results.
        listVarI = Nothing
        listVarII = Nothing
        listVarIII = Nothing
        ' 1st: get a list with the minimum number of beams and infills
        If ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit Then
            ' CustomFit uses only 1000 elements and rounds their count up instead of adding
            ' infills. X = 2300 gives floor(2300/1000) = 2 with remainder 300 > 1, so three
            ' elements.
            n100 = Math.Floor(Math.Round(X) / 1000)
            X -= n100 * 1000

            ' 2nd: check infills
            If X > 1 Then n100 += 1

            listVarI = GetElementBaseList(n100, 0, 0, direction)
            ' A rejected list becomes Nothing. InsertSpecialElements then skips it, and
            ' GetMinLoadFactorList returns Nothing because the other variants were cleared.
            If IsFilterCheckOK(listVarI, filters) = False Then listVarI = Nothing

            InsertSpecialElements(listVarI, direction)

            listVarI = GetMinLoadFactorList(direction)
            Return listVarI

        End If
        ' Otherwise the length is filled greedily with the largest enabled size first, and X keeps
        ' the remainder. For example, X = 2380 with all sizes enabled gives two 1000, no 500 and
        ' one 250, leaving X = 130. Rounding before the division lets a remainder just under a
        ' multiple still count as a full element.
        If HIT2_100 Then
            n100 = Math.Floor(Math.Round(X) / 1000)
            X -= n100 * 1000
        End If
        If HIT2_50 Then
            n50 = Math.Floor(Math.Round(X) / 500)
            X -= n50 * 500
        End If
        If HIT2_25 Then
            n25 = Math.Floor(Math.Round(X) / 250)
            X -= n25 * 250
        End If
        ' Without infills, only an exact fit (remainder up to 1) is accepted.
        If HIT2_Infills = False And X > 1 Then
            Return Nothing
        End If

        ' A remainder up to 1 is an exact fit with no infill. Remainders up to 40 set the
        ' threshold to X/2 and those under 60 set it to 40, so in both cases X already reaches it
        ' and no element is traded below.
        If X <= 40 Then
            If X <= 1 Then
                listVarI = GetElementBaseList(n100, n50, n25, direction)
                If IsFilterCheckOK(listVarI, filters) = False Then listVarI = Nothing

                InsertSpecialElements(listVarI, direction)
                listVarI = GetMinLoadFactorList(direction)

                Return listVarI
            Else
                _MinInfillsLength = X / 2
            End If
        ElseIf X < 60 Then
            _MinInfillsLength = 40
        End If

        Dim freqTot As Integer = n100 + n50 + n25
        ' If the remainder is below the threshold, the smallest element used is given back and
        ' refilled with smaller enabled sizes, so the infill grows. For example, dropping a 1000
        ' with X = 70 gives 1070, adding a 500 gives 570, then floor(570/250) - 1 = 1 piece of 250
        ' leaves X = 320. The -1 keeps the remainder between 250 and 500.
        If freqTot > 0 And X < _MinInfillsLength Then
            If n25 > 0 Then
                n25 -= 1
                X += 250
                freqTot -= 1
            ElseIf n50 > 0 Then
                n50 -= 1
                X += 500
                freqTot -= 1
                If HIT2_25 Then
                    n25 += 1
                    X -= 250
                    freqTot += 1
                End If
            ElseIf n100 > 0 Then
                n100 -= 1
                X += 1000
                freqTot -= 1
                If HIT2_50 Then
                    n50 += 1
                    X -= 500
                    freqTot += 1
                End If
                If HIT2_25 Then
                    Dim n As Integer = Math.Floor(X / 250) - 1
                    n25 += n
                    X -= n * 250
                    freqTot += n
                End If
            End If
        End If


        ' Without elements there is nothing to hold infills, so no layout is returned.
        If freqTot = 0 Then
            Return Nothing
        End If

        ' Infills placed only between elements: n elements leave n - 1 gaps.
        Dim MaxInfills As Integer = freqTot - 1

        '2nd: check infills
        listVarI = GetElementBaseList(n100, n50, n25, direction)

        ' Variant I: a remainder up to 120 becomes one infill at the start, or at the end when the
        ' filters include exactly the pattern "^EF?\z". A larger remainder is split into two equal
        ' end infills, so X = 130 gives 65 at each end.
        If X <= 120 Then
            If filters IsNot Nothing Then
                If (From filter In filters Where filter = "^EF?\z").Any = True Then
                    listVarI.Add(New CutOptInfills(X, direction))
                Else
                    listVarI.Insert(0, New CutOptInfills(X, direction))
                End If
            Else
                listVarI.Insert(0, New CutOptInfills(X, direction))
            End If

        Else
            listVarI.Insert(0, New CutOptInfills(X / 2, direction))
            listVarI.Add(New CutOptInfills(listVarI(0).Length, direction))
        End If
        If IsFilterCheckOK(listVarI, filters) = False Then
            listVarI = Nothing
        End If

        listVarII = Nothing
        ' Number of infills needed so that none exceeds 120: X/120 rounded up, with a 0.001
        ' tolerance for exact multiples. For example, X = 130 gives 1 + 1 = 2.
        Dim nMaxInfills As Double = CInt(Math.Floor(Math.Round(X) / 120))
        If Math.Abs(X - nMaxInfills * 120) > 0.001 Then nMaxInfills += 1
        ' Variant II is capped by the gaps between elements. With a single element it is not built
        ' and stays Nothing.
        Dim nInfills As Integer = Math.Min(MaxInfills, nMaxInfills)
        If nInfills > 0 Then
            listVarII = GetElementBaseList(n100, n50, n25, direction)
            Dim LenInfills As Double = X / nInfills
            ' Inserting from the highest index down places one infill after each of the first
            ' nInfills elements without shifting later targets, so [E, E, E] with two infills
            ' becomes [E, F, E, F, E].
            For i As Integer = nInfills To 1 Step -1
                listVarII.Insert(i, New CutOptInfills(LenInfills, direction))
            Next
        End If
        If IsFilterCheckOK(listVarII, filters) = False Then
            listVarII = Nothing
        End If

        ' Variant III also allows one infill before the first element and one after the last,
        ' hence up to two more than the gaps.
        nInfills = Math.Min(MaxInfills + 2, nMaxInfills)
        listVarIII = Nothing
        listVarIII = GetElementBaseList(n100, n50, n25, direction)
        Dim LenInfills3 As Double = X / nInfills
        ' Indices past the end are appended, so two elements with three infills become [F, E, F,
        ' E, F].
        For i As Integer = nInfills - 1 To 0 Step -1
            If i > listVarIII.Count - 1 Then
                listVarIII.Add(New CutOptInfills(LenInfills3, direction))
            Else
                listVarIII.Insert(i, New CutOptInfills(LenInfills3, direction))

            End If
        Next
        If IsFilterCheckOK(listVarIII, filters) = False Then
            listVarIII = Nothing
        End If
        ' HT pieces go in after the infills, so their positions come from the final layout of each
        ' variant.
        InsertSpecialElements(listVarI, direction)
        InsertSpecialElements(listVarII, direction)
        InsertSpecialElements(listVarIII, direction)

        ' Returns the variant with the lowest load factor among those that IsCuttingVariantAllow
        ' accepts.
        Return GetMinLoadFactorList(direction)

    End Function

    ''' <summary>
    ''' Get a group of CuttingVariants
    ''' </summary>
    ''' <param name="length"></param>
    ''' <param name="ElementsCuttingWasteOptimization"></param>
    ''' <param name="HIT2_100"></param>
    ''' <param name="HIT2_50"></param>
    ''' <param name="HIT2_25"></param>
    ''' <param name="HIT2_Infills"></param>
    ''' <param name="direction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHIT2CuttingVariants(ByVal length As Double, _
           ByVal ElementsCuttingWasteOptimization As EElementsCuttingWasteOptimization, _
           ByVal HIT2_100 As Boolean, _
           ByVal HIT2_50 As Boolean, _
           ByVal HIT2_25 As Boolean, _
           ByVal HIT2_Infills As Boolean, _
           ByVal direction As String) As IList(Of IList(Of ICuttingElement))
        ' The flag makes every variant pass IsCuttingVariantAllow, so all three lists are kept and
        ' can be collected from the fields afterwards.
        _IsGetHIT2CuttingVariants = True
        Dim res As New List(Of IList(Of ICuttingElement))
        ' Returns an empty list when no layout could be built. In CustomFit mode or on an exact
        ' fit, only listVarI exists.
        If GetElementList(length, ElementsCuttingWasteOptimization, HIT2_100, HIT2_50, HIT2_25, HIT2_Infills, direction) IsNot Nothing Then
            If listVarI IsNot Nothing Then
                If listVarI.Count > 0 Then res.Add(listVarI)
            End If
            If listVarII IsNot Nothing Then
                If listVarII.Count > 0 Then res.Add(listVarII)
            End If
            If listVarIII IsNot Nothing Then
                If listVarIII.Count > 0 Then res.Add(listVarIII)
            End If
        End If
        _IsGetHIT2CuttingVariants = False
        Return res
    End Function

    ''' <summary>
    ''' Decides whether a built layout may be used. Multipiece bearings accept any layout; otherwise
    ''' the IValidatingController from the service provider decides, and a missing validator rejects
    ''' the layout. Both services are looked up once and then cached in fields.
    ''' </summary>
    Public Function IsCuttingVariantAllow(ByVal cuttingElements As IList(Of ICuttingElement)) As Boolean
        'check if it is allowed to change the element length
        If _IsGetHIT2CuttingVariants Then
            Return True
        End If

        If _viewController Is Nothing Then
            _viewController = m_serviceContainer.GetService(Of IViewController)()
        End If
        ' The view model must be a HitPosition. A bearing without a HitBearingBase component falls
        ' through to validation.
        Dim bearingBase As HitBearingBase = CType(CType(_viewController.Model, HitPosition).Bearing.GetComponent(Of HitBearingBase)(), HitBearingBase)
        If bearingBase IsNot Nothing AndAlso bearingBase.Piece = BearingPieceType.Multipiece Then
            Return True
        End If
        If _valtionService Is Nothing Then _valtionService = m_serviceContainer.GetService(Of IValidatingController)()
        Return If(_valtionService Is Nothing, False, _valtionService.ValidateCuttingVariant(cuttingElements))
    End Function

    ''' <summary>
    ''' Encodes the layout as a string (E for an element, F for an infill or air gap, HT for an HT
    ''' piece) and accepts it when any filter regex matches anywhere in that string. For example,
    ''' [F, E, E] becomes "FEE". With no filters everything is accepted; a Nothing layout is
    ''' rejected when filters are given.
    ''' </summary>
    Public Function IsFilterCheckOK(ByVal listVar As IList(Of ICuttingElement), ByVal filters As IList(Of String)) As Boolean
        If filters Is Nothing Then Return True
        If listVar Is Nothing Then Return False

        Dim listStr As String = String.Empty
        For Each item In listVar
            ' These are exact type comparisons, so a subclass of these types adds no letter.
            If item.GetType Is GetType(CutOptElement) Then listStr &= "E"
            If item.GetType Is GetType(CutOptInfills) Then listStr &= "F"
            If item.GetType Is GetType(CutOptAirGab) Then listStr &= "F"
            If item.GetType Is GetType(CutOptHT) Then listStr &= "HT"
        Next

        For Each item As String In filters
            If Regex.Match(listStr, item).Success Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Get the length diff for a list of special elements(like HT) which are less than geo length
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDeltaLengthSpecialElements() As Double
        ' Sums the lengths of HT pieces whose midpoint lies within Geo with a 0.1 tolerance, the
        ' same test InsertSpecialElements uses, so the length removed here equals what is inserted
        ' later. For example, an HT from 950 to 1050 has midpoint 1000 and adds 100.
        If HTElements Is Nothing Then Return 0
        Dim MaxLenActual As Double = 0
        Dim x1, x2 As Double
        For i As Integer = 0 To HTElements.Count - 1
            x1 = (HTElements(i).xEnd + HTElements(i).xStart) / 2
            If x1 >= Geo.xStart - 0.1 And x1 <= Geo.xEnd + 0.1 Then
                MaxLenActual += HTElements(i).xEnd - HTElements(i).xStart
            End If
        Next
        Return MaxLenActual
    End Function

    ''' <summary>
    ''' Insert special elements(like HT) to the standard bearing listVar, it also changes the listVarI,listVarII and listVarIII
    ''' </summary>
    ''' <param name="listVar"></param>
    ''' <param name="direction"></param>
    ''' <remarks></remarks>
    Private Sub InsertSpecialElements(ByVal listVar As IList(Of ICuttingElement), ByVal direction As String)

        ' Nothing and empty layouts are left unchanged, which lets callers pass rejected variants.
        If (HTElements Is Nothing) Or (listVar Is Nothing) Then
            Return
        End If
        If listVar.Count < 1 Then Return
        Dim x As Double
        Dim x1 As Double
        Dim Delta As Double
        Dim DeltaMin As Double
        Dim pos As Integer
        For i As Integer = 0 To HTElements.Count - 1
            x1 = (HTElements(i).xStart + HTElements(i).xEnd) / 2
            If x1 >= Geo.xStart - 0.1 And x1 <= Geo.xEnd + 0.1 Then
                ' For each HT inside Geo, the layout is walked from Geo.xStart while accumulating
                ' end positions, and the HT goes right after the piece whose end is nearest the HT
                ' midpoint. With Geo.xStart 0, [1000, 1000] and midpoint 1000, the first end is
                ' closest, giving [1000, HT, 1000]. HTs inserted earlier count in the positions of
                ' later ones.
                x = Geo.xStart
                'set an Bigger value
                DeltaMin = Double.MaxValue
                'set a negative value
                pos = -1
                For j As Integer = 0 To listVar.Count - 1
                    x += listVar(j).Length
                    Delta = Math.Abs(x1 - x)
                    If Delta < DeltaMin Then
                        pos = j
                        DeltaMin = Delta
                    End If
                Next
                ' pos stays -1 only if no distance is below Double.MaxValue; in that case the HT
                ' goes to the start.
                If pos > -1 Then
                    Dim HT As New CutOptHT(HTElements(i).xEnd - HTElements(i).xStart, direction)
                    listVar.Insert(pos + 1, HT)
                Else
                    Dim HT As New CutOptHT(HTElements(i).xEnd - HTElements(i).xStart, direction)
                    listVar.Insert(0, HT)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Get one Bearing which has min LoadFactor, it also changes the listVarI,listVarII and listVarIII
    ''' </summary>
    ''' <param name="direction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMinLoadFactorList(ByVal direction As String) As IList(Of ICuttingElement)
        ' Scores variants I, II and III in that order. Ties keep the earlier variant because the
        ' comparison is strict. Returns Nothing if no variant exists or none is allowed.
        Dim LF As Double
        Dim ReturnList As IList(Of ICuttingElement) = Nothing
        Dim ListTemp As IList(Of ICuttingElement)
        Dim LoadFactorMin As Double = Double.MaxValue
        If listVarI IsNot Nothing Then
            LF = SetLoadFactor(listVarI)
            If LF < LoadFactorMin AndAlso IsCuttingVariantAllow(listVarI) = True Then
                LoadFactorMin = LF
                ReturnList = listVarI
            End If
        End If

        ' After scoring, infills up to 40 long are replaced in place by air gaps of the same
        ' length. Both count as unsupported in SetLoadFactor and as F in the filter string, so the
        ' chosen score does not change. The replacement is visible in the stored lists, including
        ' the returned one.
        If listVarI IsNot Nothing Then
            For i As Integer = 0 To listVarI.Count - 1
                If TypeOf listVarI(i) Is CutOptInfills Then
                    If listVarI(i).Length <= 40 Then
                        Dim AirGab As New CutOptAirGab(listVarI(i).Length, direction)
                        listVarI.RemoveAt(i)
                        listVarI.Insert(i, AirGab)
                    End If
                End If
            Next
        End If

        If listVarII IsNot Nothing Then
            LF = SetLoadFactor(listVarII)
            If LF < LoadFactorMin AndAlso IsCuttingVariantAllow(listVarII) = True Then
                LoadFactorMin = LF
                ReturnList = listVarII
            End If
        End If

        If listVarII IsNot Nothing Then
            For i As Integer = 0 To listVarII.Count - 1
                If TypeOf listVarII(i) Is CutOptInfills Then
                    If listVarII(i).Length <= 40 Then
                        Dim AirGab As New CutOptAirGab(listVarII(i).Length, direction)
                        listVarII.RemoveAt(i)
                        listVarII.Insert(i, AirGab)
                    End If
                End If
            Next
        End If
        If listVarIII IsNot Nothing Then
            LF = SetLoadFactor(listVarIII)
            If LF < LoadFactorMin AndAlso IsCuttingVariantAllow(listVarIII) = True Then
                LoadFactorMin = LF
                ReturnList = listVarIII
            End If
        End If
        If listVarIII IsNot Nothing Then
            For i As Integer = 0 To listVarIII.Count - 1
                If TypeOf listVarIII(i) Is CutOptInfills Then
                    If listVarIII(i).Length <= 40 Then
                        Dim AirGab As New CutOptAirGab(listVarIII(i).Length, direction)
                        listVarIII.RemoveAt(i)
                        listVarIII.Insert(i, AirGab)
                    End If
                End If
            Next
        End If

        Return ReturnList
    End Function

End Class
