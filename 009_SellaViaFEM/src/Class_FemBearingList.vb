' Holds the FEM bearings as one shared FemBearingList and turns the chosen load case, unit mode
' and force kind into labels and numbers. PolygonFemLoad is a separate load record holding a
' polygon of points, a PF value and a flag, and it sets the load case and texts inherited from
' FemLoad. Callers reach the shared list through GetInstance and set LF, Combi, Einheit and Kraft.
' StrLF_Einheit, AbsMax, Value and ExValue then read those settings to pick which per-bearing
' series to return. Set_MinMax, SetMemory and Get_CornerPointsInfluence pass their work to each
' bearing in list order, and Clear empties the bearings together with the combination rules and
' groups.
Imports System.Drawing
Imports SellaVia.Calculation

''' <summary>
''' Load given as a polygon of PointF vertices with a PF factor and a flag exposed as
''' TouchElementsWidthLoads; the load case and both texts go into the inherited FemLoad members.
''' </summary>
Public Class PolygonFemLoad
    Inherits FemLoad

    Private _points As New List(Of PointF)
    Private _touchElementsWithLoads As Boolean = True
    Private _pf As Double

    ''' <summary>
    ''' Keeps the caller's points list itself rather than a copy, so later changes to that list show
    ''' through Points; the empty list from the field initializer is replaced here.
    ''' </summary>
    Public Sub New(ByVal loadCase As Integer, pf As Double, points As List(Of PointF), ByVal touchElementsWidthLoads As Boolean, ByVal text As String, ByVal shortText As String)
        Me.LoadCase = loadCase
        _pf = pf
        _points = points
        _touchElementsWithLoads = touchElementsWidthLoads
        Me.Text = text
        Me.ShortText = shortText
    End Sub

    Public Property PF() As Double
        Set(ByVal value As Double)
            _pf = value
        End Set
        Get
            Return _pf
        End Get
    End Property

    Public Property Points() As List(Of PointF)
        Set(ByVal value As List(Of PointF))
            _points = value
        End Set
        Get
            Return _points
        End Get
    End Property

    Public Property TouchElementsWidthLoads() As Boolean
        Set(ByVal value As Boolean)
            _touchElementsWithLoads = value
        End Set
        Get
            Return _touchElementsWithLoads
        End Get
    End Property

End Class
''' <summary>
''' Single shared collection of bearings; the private constructor means the only instance comes from
''' GetInstance.
''' </summary>
Public Class FemBearingList
    ''' <summary>
    ''' Output mode read by StrEinheit, AbsMax, Value and ExValue: kn selects the plain series, kN_m
    ''' the _m series, and TR the T series whose entries hold a pair of values.
    ''' </summary>
    Public Enum eEinheit
        kn = 1
        kN_m = 2
        TR = 3
    End Enum

    ''' <summary>
    ''' Vz to M (1 to 4) also serve as 1-based indexes into the Choose lists in StrEinheit. Dz has
    ''' no branch in AbsMax, Value or ExValue, so those return 0 for it, while StrEinheit answers
    ''' with fz [mm].
    ''' </summary>
    Public Enum eKraft
        Vz = 1
        MX = 2
        MY = 3
        M = 4
        Dz = 5
    End Enum

    ''' <summary>
    ''' Both properties return the live lists, so callers fill or edit them directly; Clear empties
    ''' both.
    ''' </summary>
    ReadOnly Property CombinationRules() As List(Of LoadCombination)
        Get
            Return mCombinationRules
        End Get
    End Property
    ReadOnly Property CombinationGroups() As List(Of List(Of Integer))
        Get
            Return mCombinationGroups
        End Get
    End Property

    ''' <summary>
    ''' Load-case selector shared by StrLF and ExValue: a positive number names one load case, 0
    ''' takes all, and -1 and -2 select the extremes that ExValue accepts.
    ''' </summary>
    Public Property LF() As Integer
        Get
            Return mLF
        End Get
        Set(ByVal value As Integer)
            mLF = value
        End Set
    End Property
    ''' <summary>
    ''' Combination number that StrLF shows as a K prefix only when LF is -1 or -2 and Combi is
    ''' above 0.
    ''' </summary>
    Public Property Combi() As Byte
        Get
            Return mCombi
        End Get
        Set(ByVal value As Byte)
            mCombi = value
        End Set
    End Property
    Public Property Einheit() As eEinheit
        Get
            Return mEinheit
        End Get
        Set(ByVal value As eEinheit)
            mEinheit = value
        End Set
    End Property
    Public Property Kraft() As eKraft
        Get
            Return mKraft
        End Get
        Set(ByVal value As eKraft)
            mKraft = value
        End Set
    End Property
    ''' <summary>
    ''' Joins load-case text and unit text. For example, LF=2, Einheit=kn and Kraft=Vz give "LF2 -
    ''' Vz [kN]". With LF=0 only the unit text is returned, since StrLF would be empty.
    ''' </summary>
    Public ReadOnly Property StrLF_Einheit() As String
        Get
            If mLF <> 0 Then
                Return Me.StrLF & " - " & Me.StrEinheit
            Else
                Return Me.StrEinheit
            End If
        End Get
    End Property
    Public ReadOnly Property StrLF() As String
        Get
            Dim s As String
            ' Examples: LF=-1 with Combi=3 gives "K3 - Max", LF=-1 with Combi=0 gives "Max", and
            ' LF=5 gives "LF5".
            Select Case mLF
                Case 0    'alle LF
                    s = ""
                Case -1   'Maximum
                    s = "Max"
                    If mCombi > 0 Then
                        s = "K" & mCombi & " - " & s
                    End If
                Case -2   'Minimum
                    s = "Min"
                    If mCombi > 0 Then
                        s = "K" & mCombi & " - " & s
                    End If
                Case Else
                    s = "LF" & mLF
            End Select
            Return s
        End Get
    End Property
    Public ReadOnly Property StrEinheit() As String
        Get
            ' Dz is checked first because it has one fixed unit whatever Einheit holds.
            If mKraft <> eKraft.Dz Then
                Select Case mEinheit
                    Case eEinheit.kn
                        If mKraft = eKraft.Vz Then
                            Return "Vz [kN]"
                        Else
                            ' Choose is 1-based, so the enum value picks the name directly: MX=2
                            ' gives "Mx", MY=3 gives "My" and M=4 gives "M".
                            Return [Choose](mKraft, "Vz", "Mx", "My", "M").ToString & " [kNm]"

                        End If
                    Case eEinheit.kN_m
                        If mKraft = eKraft.Vz Then
                            Return "Vz [kN], [kN/m]"
                        Else
                            Return [Choose](mKraft, "Vz", "Mx", "My", "M").ToString & " [kNm], [kNm/m]"
                        End If
                    Case eEinheit.TR
                        If mKraft = eKraft.Vz Then
                            Return "T - " & "Vz [kN/m]"
                        Else
                            Return "T - " & [Choose](mKraft, "Vz", "Mx", "My", "M").ToString & " [kNm/m]"
                        End If
                End Select
            Else
                Return "fz [mm]"
            End If
            ' Reached only when Einheit holds none of the three enum values.
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property Bearing() As List(Of FemBearing)
        Get
            Return mBearing
        End Get
    End Property


    Private mBearing As New List(Of FemBearing)

    Private mEinheit As eEinheit
    Private mKraft As eKraft
    Private mLF As Integer
    Private mCombi As Byte
    Public DebugModus As Boolean
    Private mCombinationRules As List(Of LoadCombination) = New List(Of LoadCombination)
    Private mCombinationGroups As List(Of List(Of Integer)) = New List(Of List(Of Integer))

    ''' <summary>
    ''' Defaults are Vz force, per-metre units and load case 1.
    ''' </summary>
    Private Sub New()
        '*------------------
        '*-- Initialisieren
        '*------------------
        DebugModus = False

        mKraft = eKraft.Vz
        mEinheit = eEinheit.kN_m
        mLF = 1


        Clear()

    End Sub

    ''' <summary>
    ''' The one shared instance. It is created lazily by GetInstance and never replaced, since
    ''' nothing else assigns it.
    ''' </summary>
    Private Shared locFemAuflager As FemBearingList

    ''' <summary>
    ''' Unnamed mutex, so it serializes only the threads of this process around the first creation.
    ''' </summary>
    Private Shared locMutex As New System.Threading.Mutex()

    ''' <summary>
    ''' Takes the lock, creates the instance if missing, and releases the lock in Finally so a
    ''' throwing constructor does not leave the mutex held. Concurrent first calls therefore all
    ''' receive the same object.
    ''' </summary>
    Public Shared Function GetInstance() As FemBearingList
        locMutex.WaitOne()
        Try
            If locFemAuflager Is Nothing Then
                locFemAuflager = New FemBearingList()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try

        Return locFemAuflager
    End Function


    ''' <summary>
    ''' The only way to reset the shared instance, because it is never recreated; the combination
    ''' rules and groups are emptied along with the bearings.
    ''' </summary>
    Public Sub Clear()
        '*--------------------------
        '*-- Anzahl auf 0 setzen
        '*--------------------------
        mBearing.Clear()
        mCombinationRules.Clear()
        mCombinationGroups.Clear()
    End Sub
    ''' <summary>
    ''' Passes the call to each bearing in list order.
    ''' </summary>
    Public Sub Set_MinMax()
        '*-------------------------------
        '*-- Min Max Endschnittgrößen
        '*-------------------------------
        For Count = 0 To mBearing.Count - 1
            mBearing(Count).Set_MinMax()
        Next
    End Sub
    ''' <summary>
    ''' Needs at least one bearing, because bearing 0 seeds the result before the loop. LF is handed
    ''' to the per-bearing series and is not changed despite ByRef. Each bearing contributes the
    ''' larger magnitude of its Min and Max. For example, bearing 0 with Min -5 and Max 3 gives 5,
    ''' bearing 1 with Min -2 and Max 7 gives 7, so the result is 7. Dz or an unknown Einheit leaves
    ''' the result at 0.
    ''' </summary>
    Public Function AbsMax(ByRef LF As Byte) As Double
        '*--------------------------------------------
        '*-- Maximale Schnittgröße der Auflagerlinie
        '*--------------------------------------------
        Dim Retval As Double
        Dim R1 As Double
        Select Case mEinheit
            Case eEinheit.kn
                Select Case mKraft
                    Case eKraft.Vz
                        Retval = AbsMaxWert(mBearing(0).VzLF(LF).Min, mBearing(0).VzLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).VzLF(LF).Min, mBearing(Count).VzLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.MX
                        Retval = AbsMaxWert(mBearing(0).MxLF(LF).Min, mBearing(0).MxLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).MxLF(LF).Min, mBearing(Count).MxLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.MY
                        Retval = AbsMaxWert(mBearing(0).MyLF(LF).Min, mBearing(0).MyLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).MyLF(LF).Min, mBearing(Count).MyLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.M
                        Retval = AbsMaxWert(mBearing(0).MLF(LF).Min, mBearing(0).MLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).MLF(LF).Min, mBearing(Count).MLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next

                End Select
            ' Same scan as above, over the per-metre _m series.
            Case eEinheit.kN_m
                Select Case mKraft
                    Case eKraft.Vz
                        Retval = AbsMaxWert(mBearing(0).VzLF_m(LF).Min, mBearing(0).VzLF_m(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).VzLF_m(LF).Min, mBearing(Count).VzLF_m(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.MX
                        Retval = AbsMaxWert(mBearing(0).MxLF_m(LF).Min, mBearing(0).MxLF_m(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).MxLF_m(LF).Min, mBearing(Count).MxLF_m(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.MY
                        Retval = AbsMaxWert(mBearing(0).MyLF_m(LF).Min, mBearing(0).MyLF_m(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).MyLF_m(LF).Min, mBearing(Count).MyLF_m(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.M
                        Retval = AbsMaxWert(mBearing(0).MLF_m(LF).Min, mBearing(0).MLF_m(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).MLF_m(LF).Min, mBearing(Count).MLF_m(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                End Select
            ' Same scan over the T_q series, whose entries also expose Min and Max.
            Case eEinheit.TR
                Select Case mKraft
                    Case eKraft.Vz
                        Retval = AbsMaxWert(mBearing(0).T_q_VzLF(LF).Min, mBearing(0).T_q_VzLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).T_q_VzLF(LF).Min, mBearing(Count).T_q_VzLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.MX
                        Retval = AbsMaxWert(mBearing(0).T_q_MxLF(LF).Min, mBearing(0).T_q_MxLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).T_q_MxLF(LF).Min, mBearing(Count).T_q_MxLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.MY
                        Retval = AbsMaxWert(mBearing(0).T_q_MyLF(LF).Min, mBearing(0).T_q_MyLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).T_q_MyLF(LF).Min, mBearing(Count).T_q_MyLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                    Case eKraft.M
                        Retval = AbsMaxWert(mBearing(0).T_q_MLF(LF).Min, mBearing(0).T_q_MLF(LF).Max)
                        For Count = 1 To mBearing.Count - 1
                            R1 = AbsMaxWert(mBearing(Count).T_q_MLF(LF).Min, mBearing(Count).T_q_MLF(LF).Max)
                            If R1 > Retval Then
                                Retval = R1
                            End If
                        Next
                End Select

        End Select
        Return Retval
    End Function
    ''' <summary>
    ''' Returns the value at point j of bearing i for load case LF, picking the series by Einheit
    ''' and Kraft. i must be a valid bearing index. The ByRef arguments are only read.
    ''' </summary>
    Public Function Value(ByRef LF As Byte, ByRef i As Integer, ByRef j As Integer) As Double
        Select Case mEinheit
            Case eEinheit.kn
                Select Case mKraft
                    Case eKraft.Vz
                        Return mBearing(i).Vz(LF, j)
                    Case eKraft.MX
                        Return mBearing(i).MX(LF, j)
                    Case eKraft.MY
                        Return mBearing(i).MY(LF, j)
                    Case eKraft.M
                        Return mBearing(i).M(LF, j)
                End Select
            Case eEinheit.kN_m
                Select Case mKraft
                    Case eKraft.Vz
                        Return mBearing(i).Vz_m(LF, j)
                    Case eKraft.MX
                        Return mBearing(i).MX_m(LF, j)
                    Case eKraft.MY
                        Return mBearing(i).MY_m(LF, j)
                    Case eKraft.M
                        Return mBearing(i).M_m(LF, j)
                End Select
            Case eEinheit.TR
                Select Case mKraft
                    Case eKraft.Vz
                        ' TR entries hold two values: j=0 returns Q1 and j=1 returns Q2 through
                        ' 1-based Choose. Both arguments are evaluated before Choose picks one, so
                        ' TVz(LF) is read twice.
                        Return [Choose](j + 1, mBearing(i).TVz(LF).Q1, mBearing(i).TVz(LF).Q2)
                    Case eKraft.MX
                        Return [Choose](j + 1, mBearing(i).TMx(LF).Q1, mBearing(i).TMx(LF).Q2)
                    Case eKraft.MY
                        Return [Choose](j + 1, mBearing(i).TMy(LF).Q1, mBearing(i).TMy(LF).Q2)
                    Case eKraft.M
                        Return [Choose](j + 1, mBearing(i).TM(LF).Q1, mBearing(i).TM(LF).Q2)
                End Select

        End Select
        ' Reached for Dz or an Einheit outside the enum.
        Return 0.0
    End Function
    ''' <summary>
    ''' Extreme value at point j of bearing i. Only LF -1 (maximum) and -2 (minimum) are accepted,
    ''' and they map to extreme index 1 and 0. Any other LF returns 0 without touching the bearings.
    ''' KombiNr goes unchanged to the bearing and defaults to 0.
    ''' </summary>
    Public Function ExValue(ByVal LF As Integer, ByRef i As Integer, ByRef j As Integer, Optional ByRef KombiNr As Byte = 0) As Double
        Dim LF1 As Byte
        Select Case LF
            Case -1
                LF1 = 1
            Case -2
                LF1 = 0
            Case Else
                Return 0.0
        End Select

        Select Case mEinheit
            Case eEinheit.kn
                Select Case mKraft
                    Case eKraft.Vz
                        Return mBearing(i).ExVz(LF1, j, KombiNr)
                    Case eKraft.MX
                        Return mBearing(i).ExMX(LF1, j, KombiNr)
                    Case eKraft.MY
                        Return mBearing(i).ExMY(LF1, j, KombiNr)
                    Case eKraft.M
                        Return mBearing(i).ExM(LF1, j, KombiNr)
                End Select
            Case eEinheit.kN_m
                Select Case mKraft
                    Case eKraft.Vz
                        Return mBearing(i).ExVz_m(LF1, j, KombiNr)
                    Case eKraft.MX
                        Return mBearing(i).ExMX_m(LF1, j, KombiNr)
                    Case eKraft.MY
                        Return mBearing(i).ExMY_m(LF1, j, KombiNr)
                    Case eKraft.M
                        Return mBearing(i).ExM_M(LF1, j, KombiNr)
                End Select
            Case eEinheit.TR
                Select Case mKraft
                    Case eKraft.Vz
                        ' As in Value, j=0 selects q1 and j=1 selects q2; the ExT call runs once
                        ' for each Choose argument with the same inputs.
                        Return [Choose](j + 1, mBearing(i).ExTVz(LF1, KombiNr).q1, mBearing(i).ExTVz(LF1, KombiNr).q2)
                    Case eKraft.MX
                        Return [Choose](j + 1, mBearing(i).ExTMx(LF1, KombiNr).q1, mBearing(i).ExTMx(LF1, KombiNr).q2)
                    Case eKraft.MY
                        Return [Choose](j + 1, mBearing(i).ExTMy(LF1, KombiNr).q1, mBearing(i).ExTMy(LF1, KombiNr).q2)
                    Case eKraft.M
                        Return [Choose](j + 1, mBearing(i).ExTM(LF1, KombiNr).q1, mBearing(i).ExTM(LF1, KombiNr).q2)
                End Select

        End Select
        Return 0.0
    End Function
    ''' <summary>
    ''' Passes the call to every bearing in list order and keeps no state of its own.
    ''' </summary>
    Public Sub SetMemory()
        '*----------------------------------
        '*-- Einflusslinien initialisieren
        '*----------------------------------
        For Count = 0 To mBearing.Count - 1
            mBearing(Count).SetMemory()
        Next
    End Sub
    ''' <summary>
    ''' Works in two passes. Every bearing first builds its corner-point influence data, and only
    ''' then is each one paired with the others, so the partner handed to Get_CutBearing has already
    ''' run Create_CornerPointsInfluence.
    ''' </summary>
    Public Sub Get_CornerPointsInfluence()
        For Count = 0 To mBearing.Count - 1
            mBearing(Count).Create_CornerPointsInfluence()
        Next
        ' Visits ordered pairs in both directions and skips self-pairs, so n bearings give n*(n-1)
        ' calls (3 bearings give 6). Both list indexes are passed along with the partner.
        For Count1 = 0 To mBearing.Count - 1
            For Count2 = 0 To mBearing.Count - 1
                If Count2 <> Count1 Then
                    mBearing(Count1).Get_CutBearing(mBearing(Count2), Count1, Count2)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Magnitude of whichever argument is larger in absolute value: a=-5 and b=3 give 5. On a tie,
    ''' |b| is returned, which equals |a|.
    ''' </summary>
    Private Function AbsMaxWert(ByVal a As Double, ByVal b As Double) As Double
        Dim MaxWert As Double
        If System.Math.Abs(a) > System.Math.Abs(b) Then
            MaxWert = System.Math.Abs(a)
        Else
            MaxWert = System.Math.Abs(b)
        End If
        Return MaxWert
    End Function
End Class
