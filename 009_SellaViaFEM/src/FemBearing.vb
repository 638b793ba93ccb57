Imports System.Drawing

''' <summary>
''' Definiert den Typ des Lagers
''' </summary>
Public Class FemBearing

#Region "Private constant"
    ''' <summary>
    ''' Bearings whose first-to-last node distance, rounded to three decimals, is at most this value
    ''' are treated as e_Einzellast in Get_Determinant_InternalForce; longer ones are treated as
    ''' e_Streckenlast. Example: a distance of 0.9004 rounds to 0.9 and still counts as a point
    ''' bearing.
    ''' </summary>
    Private Const Length_PointBearing = 0.9
#End Region

#Region "Private Members"
    ''' <summary>
    ''' Shared bearing list: Set_Force_BeginEnd looks up neighbour types in it by index, and
    ''' SetSupportReaction reads its DebugModus flag.
    ''' </summary>
    Private Bearing As FemBearingList = FemBearingList.GetInstance
    ''' <summary>
    ''' Shared model: its Knoten supply every coordinate used here, and its maxLF sets the load case
    ''' dimension of every per-load-case array.
    ''' </summary>
    Private FEM As FiniteElemente = FiniteElemente.GetInstance
    ''' <summary>
    ''' Keyed by the series names Vz, Mx, My, M and their _m variants, filled only by
    ''' SetExtremeValues and emptied by clear. Every Ex accessor, Set_MinMax and the Cal_Sum
    ''' routines throw KeyNotFoundException if they read it before it is filled.
    ''' </summary>
    Private mCombinationValueList As New Dictionary(Of String, FemCombinationValues)
    ''' <summary>
    ''' The property setter hands this strategy a back reference to the bearing.
    ''' </summary>
    Private mSupportReactionEvaluationStategy As IFemSupportReactionEvaluationStategy = Nothing

    ''' <summary>
    ''' Node numbers into FEM.Knoten, 1-based. Slot 0 is the placeholder left by clear, so UBound
    ''' equals the number of nodes added.
    ''' </summary>
    Private mKnoten() As Integer                           'Die Knoten über die das Lager definiert ist

    'Kräfte: Pfostenkräfte / Lagerkräfte
    'LF: Lastfall
    Private mVz(,) As Double                               'Aufnehmbare Zugkräfte für die verschiedenen Lastfälle
    ''' <summary>
    ''' mVz and the seven nodal arrays below are indexed (load case, node index), and both
    ''' dimensions are used from 1. SetMemory sizes them to (FEM.maxLF, Count).
    ''' </summary>
    Private mMX(,) As Double                               'Aufnehmbare Drehmomment um die X-Achse
    Private mMY(,) As Double                               'Aufnehmbare Drehmomment um die Y-Achse
    Private mM(,) As Double                               'Resultierendes Drehmoment
    ''' <summary>
    ''' The _m arrays hold the values of the four arrays above divided by each node's tributary
    ''' length; SetForcesPerLinealMeter fills them.
    ''' </summary>
    Private mVz_m(,) As Double                            'Druckkräfte, Kräfte pro laufenden Meter
    Private mMX_m(,) As Double                            'Drehmoment um die X-Achse, pro laufenden Meter
    Private mMY_m(,) As Double                            'Drehmoment um die Yü-Achse, pro laufenden Meter
    Private mM_m(,) As Double                             'Resultierendes Drehmoment pro lfm
    ''' <summary>
    ''' When set, SetSupportReaction reverses the sign of the incoming Vz, MX or MY before storing
    ''' it.
    ''' </summary>
    Private mPresageChange_Vz As Boolean
    Private mPresageChange_MX As Boolean
    Private mPresageChange_MY As Boolean
    ''' <summary>
    ''' clear sets this to -1, meaning no neighbour. Any value of 0 or more is used as an index into
    ''' Bearing.Bearing and makes the first node share its reaction through Set_Force_BeginEnd.
    ''' </summary>
    Private mPreLager As Integer                          '/Lagerindex der in Sketchrichtung vor dem aktuellen Lager liegt
    ''' <summary>
    ''' Same rule as mPreLager, applied to the last node (index Count).
    ''' </summary>
    Private mPostLager As Integer                         '/Lagerindex der in Sketchrichtung nach dem aktuellen Lager liegt

    'Lagerung der Pfosten
    Enum eTypeLager
        ''' <summary>
        ''' The base members get consecutive values, VEinSp = 1 through EVEinSpYRi = 8. Every Select
        ''' Case on the type in this class tests only these eight.
        ''' </summary>
        VEinSp = 1                                      'ist verformungsmäßig genau definiert -> Verformungen und Kraft ok
        VEinSpXRi                                      'in X-Richtung ist verformungsmäßig genau definiert, Vz ist verformungsmäßig genau definiert, MX und MY sind über Materialkennwerte des Pfostens gegeben
        VEinSpYRi                                      'in X-Richtung ist verformungsmäßig genau definiert, Vz ist verformungsmäßig genau definiert, Undefiniert sind MY und MZ
        GelXRi                                          'in X-Richtung ist lediglich eine Lagerung vorh.
        GelYRi                                          'in Y-Richtung ist lediglich eine Lagerung vorhanden
        EGel                                            'BEide Auflagerarten im Grundriß sind undefiniert
        ''' <summary>
        ''' SetFixed, Set_Force_BeginEnd and SetSupportReaction group the two E single-node variants
        ''' with their multi-node counterparts, but SetForcesPerLinealMeter treats them like EGel
        ''' and uses only node 1.
        ''' </summary>
        EVEinSpXRi         'D.h. es existiert nur ein Systemknoten
        EVEinSpYRi         'D.h. es existiert nur ein Systemknoten
        ' Other spellings of the same bearing types (033, 043).
        Einspannlager_in_x_Richtung = VEinSpXRi
        ''' <summary>
        ''' Each alias has the value of a base member, so a bearing typed with an alias goes through
        ''' exactly the same branches as that base member.
        ''' </summary>
        xy_einfeld = VEinSpXRi
        Virt4 = VEinSpXRi
        Vertikal_Me = VEinSpXRi
        Vertical_Me_Fx = VEinSpXRi
        Moment = VEinSpXRi
        StiffElement = VEinSpXRi
        Einspannlager_in_y_Richtung = VEinSpYRi
        xy_zwängung = VEinSpYRi
        Virt5 = VEinSpYRi
        Twisting = VEinSpYRi
        Kipplager_in_x_Richtung = GelXRi
        x_einfeld = GelXRi
        Virt24 = GelXRi
        Gelenkig = GelXRi
        Length = GelXRi
        EdgeSupports = GelXRi
        Kipplager_in_y_Richtung = GelYRi
        y_einfeld = GelYRi
        Virt34 = GelYRi
        Pressure = GelYRi
        nur_w = EGel
        Punkt = EGel
        Punktlager = EGel
        PointSupport = EGel
        Eckpunktlager = EGel
        Gebettet = EGel
    End Enum
    ''' <summary>Whether a degree of freedom of the bearing (vf, yE, xE) is held.</summary>
    Enum Type
        Einspannung = 1
    End Enum
    ''' <summary>
    ''' Get_Determinant_InternalForce sets this from the bearing length: e_Einzellast (value 0) for
    ''' point bearings, e_Streckenlast (value 1) for longer ones.
    ''' </summary>
    Enum eLastTyp
        e_Einzellast               'Last
        e_Streckenlast  'Last
    End Enum

    'Verformungen

    'LF: Lastfall
    Private mTyp As eTypeLager                                         'Definition der Lager

    ''' <summary>
    ''' Holds the default e_Einzellast until Set_MinMax has run.
    ''' </summary>
    Private mLastTyp As eLastTyp                  'Lasttyp Einzellast oder Streckenlast
    ''' <summary>
    ''' The LF arrays are indexed by load case 1 to FEM.maxLF and hold the smallest and largest
    ''' nodal value of that load case, written by Set_MinMax.
    ''' </summary>
    Private mVzLF() As MinMax                                                    'MinMax(Min,Max) des LF Querkraft
    Private mVzLF_m() As MinMax
    Private mMLF() As MinMax                                                     'MinMax(Min,Max) des LF Momente
    Private mMLF_m() As MinMax
    Private mMxLF() As MinMax                                                   'MinMax(Min,Max) des LF Momente Mx
    Private mMxLF_m() As MinMax
    Private mMyLF() As MinMax                                                   'MinMax(Min,Max) des LF Momente My
    Private mMyLF_m() As MinMax

    'Einhüllende aufgrund der Berechnungsvorschrift
    Private mExVz As MinMax               'Extremvalue
    ''' <summary>
    ''' Set_MinMax copies the Ex fields from the ExValue of the matching combination series; they
    ''' drive the point or line classification and the values of Def_q and Def_M.
    ''' </summary>
    Private mExVz_m As MinMax             'Extremvalue
    Private mExM As MinMax               'Extremvalue
    Private mExM_m As MinMax             'Extremvalue
    Private mExMx As MinMax              'Extremvalue
    Private mExMx_m As MinMax            'Extremvalue
    Private mExMy As MinMax              'Extremvalue
    Private mExMy_m As MinMax            'Extremvalue

    'Einhüllende der Trapezförmigen Verteilung durch Linearisierung aufgrund der Berechnungsvorschrift
    Private mTVz() As TrapezoidalLoad                                       'Trapezoidal Load
    ''' <summary>
    ''' Per-load-case trapezoid fitted in SetTrapezoidalLoad: R is the sum of the nodal values, lR
    ''' is its lever arm from the first node, and q1 and q2 are the two end ordinates.
    ''' </summary>
    Private mTM() As TrapezoidalLoad
    Private mTMx() As TrapezoidalLoad
    Private mTMy() As TrapezoidalLoad

    'Enveloped Trapezoidal Load based on load combination
    Private mExTVz(,) As TrapezoidalLoad                                       'Trapezoidal Load
    ''' <summary>
    ''' Indexed (combination from 0, then 0 for Min or 1 for Max); Set_ExTrapez fills them from the
    ''' combination dictionary.
    ''' </summary>
    Private mExTM(,) As TrapezoidalLoad
    Private mExTMx(,) As TrapezoidalLoad
    Private mExTMy(,) As TrapezoidalLoad

    'ST.Gr.
    Private mT_q_VzLF() As MinMax                                                'MinMax(Min,Max) der Trapeznorm Vz  
    ''' <summary>
    ''' Smaller and larger of q1 and q2 of each per-load-case trapezoid, written through
    ''' Get_MinMax_TR.
    ''' </summary>
    Private mT_q_MLF() As MinMax                                                 'MinMax(Min,Max) der Trapeznorm M
    Private mT_q_MxLF() As MinMax                                               'MinMax(Min,Max) der Trapeznorm Mx
    Private mT_q_MyLF() As MinMax                                               'MinMax(Min,Max) der Trapeznorm My 

    'Extremwert Trapeznormen
    Private mExT_q_Vz As MinMax        'Extremvalue
    ''' <summary>
    ''' Envelope of the trapezoid end ordinates over all combinations, built in Set_ExTrapez.
    ''' </summary>
    Private mExT_q_M As MinMax         'Extremvalue
    Private mExT_q_Mx As MinMax        'Extremvalue
    Private mExT_q_My As MinMax        'Extremvalue

    ''' <summary>
    ''' Governing values chosen in Get_Determinant_InternalForce. For point bearings it is the
    ''' larger-magnitude of the positive and negative nodal sums; for line bearings it is the
    ''' larger-magnitude end of the per-metre envelope.
    ''' </summary>
    Private mDef_q As Double
    Private mDef_M As Double

    ''' <summary>
    ''' True when the corresponding envelope has one strictly positive and one strictly negative
    ''' end.
    ''' </summary>
    Private mSignChange_q As Boolean
    Private mSignChange_M As Boolean

    Private mSumVz_neg_Begin As Double
    Private mSumVz_neg_End As Double
    ''' <summary>
    ''' The Cal_Sum routines fill these sums from the Vz and M envelopes.
    ''' </summary>
    Private mSumVz_pos As Double
    Private mSumVz_neg As Double
    Private mSumM_pos As Double
    Private mSumM_neg As Double

    ''' <summary>
    ''' The four corners of the influence rectangle, built by Create_CornerPointsInfluence. In the
    ''' bearing's own frame they run start-lower, end-lower, end-upper, start-upper, and the default
    ''' property reads them.
    ''' </summary>
    Private mConerPointInfluence(3) As PointF

    ''' <summary>
    ''' Get_CutBearing stores here the index of another bearing whose rectangle crosses this one; 0
    ''' means no crossing has been recorded.
    ''' </summary>
    Private mCut_Bearing As Integer
    Private mCut_FromBearing As Integer
    ''' <summary>
    ''' Becomes True once Cut_FromBearing is assigned while mCut_Bearing is still 0.
    ''' </summary>
    Private mCut_FromAnotherBearing As Boolean
    ''' <summary>
    ''' Lever arms: SetSupportReaction adds Vz times these to MX and MY, but only when they are
    ''' positive.
    ''' </summary>
    Private _OffSet_MX As Double
    Private _OffSet_MY As Double
#End Region

#Region "Public Property"

    ''' <summary>
    ''' Setting the strategy also writes this bearing into the strategy's Bearing, so the two point
    ''' at each other. The setter dereferences value, so it cannot take Nothing.
    ''' </summary>
    Public Property SupportReactionEvaluationStategy As IFemSupportReactionEvaluationStategy
        Get
            SupportReactionEvaluationStategy = mSupportReactionEvaluationStategy
        End Get
        Set(value As IFemSupportReactionEvaluationStategy)
            mSupportReactionEvaluationStategy = value
            mSupportReactionEvaluationStategy.Bearing = Me
        End Set
    End Property

    ''' <summary>
    ''' Returns the dictionary itself, so callers that add or remove keys change what Set_MinMax and
    ''' the Ex accessors read.
    ''' </summary>
    Public ReadOnly Property CombinationValueList As Dictionary(Of String, FemCombinationValues)
        Get
            Return mCombinationValueList
        End Get
    End Property

    Public ReadOnly Property Cut_FromAnotherBearing As Boolean
        Get
            Return mCut_FromAnotherBearing
        End Get
    End Property

    Public Property Cut_Bearing As Integer
        Get
            Cut_Bearing = mCut_Bearing
        End Get

        Set(ByVal Value As Integer)
            mCut_Bearing = Value
        End Set
    End Property

    Public Property Cut_FromBearing As Integer
        Get
            Cut_FromBearing = mCut_FromBearing
        End Get

        Set(ByVal Value As Integer)
            mCut_FromBearing = Value
            ' The flag is raised only when this bearing has not recorded a cut bearing of its own,
            ' and nothing here lowers it again.
            If mCut_Bearing = 0 Then
                mCut_FromAnotherBearing = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' As the default property, lager(0) to lager(3) return the corners; an Index above 3 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default ReadOnly Property ConerPointInfluence(ByVal Index As Byte) As PointF
        Get
            ConerPointInfluence = mConerPointInfluence(Index)
        End Get

    End Property

    ReadOnly Property SignChange_q As Boolean
        Get
            SignChange_q = mSignChange_q
        End Get
    End Property

    ReadOnly Property SignChange_M As Boolean
        Get
            SignChange_M = mSignChange_M
        End Get
    End Property

    ''' <summary>
    ''' Meaningful only after Set_MinMax has run.
    ''' </summary>
    ReadOnly Property Def_q As Double
        Get
            Def_q = mDef_q
        End Get
    End Property

    ReadOnly Property Def_M As Double
        Get
            Def_M = mDef_M
        End Get
    End Property

    ReadOnly Property LastTyp As eLastTyp
        Get
            LastTyp = mLastTyp
        End Get
    End Property

    ''' <summary>
    ''' LF is the load case index, 1 to FEM.maxLF; slot 0 exists but Set_MinMax never fills it.
    ''' </summary>
    ReadOnly Property VzLF(ByVal LF As Byte) As MinMax
        Get
            VzLF = mVzLF(LF)
        End Get
    End Property

    ReadOnly Property ExVz As MinMax
        Get
            ExVz = mExVz
        End Get
    End Property

    ReadOnly Property VzLF_m(ByVal LF As Byte) As MinMax
        Get
            VzLF_m = mVzLF_m(LF)
        End Get
    End Property

    ReadOnly Property ExVz_m As MinMax
        Get
            ExVz_m = mExVz_m
        End Get
    End Property

    ReadOnly Property MLF(ByVal LF As Byte) As MinMax
        Get
            MLF = mMLF(LF)
        End Get
    End Property

    ReadOnly Property ExM As MinMax
        Get
            ExM = mExM
        End Get
    End Property

    ReadOnly Property MLF_m(ByVal LF As Byte) As MinMax
        Get
            MLF_m = mMLF_m(LF)
        End Get
    End Property

    ReadOnly Property ExM_m As MinMax
        Get
            ExM_m = mExM_m
        End Get
    End Property

    ReadOnly Property MxLF(ByVal LF As Byte) As MinMax
        Get
            MxLF = mMxLF(LF)
        End Get
    End Property

    ReadOnly Property ExMx As MinMax
        Get
            ExMx = mExMx
        End Get
    End Property

    ReadOnly Property MxLF_m(ByVal LF As Byte) As MinMax
        Get
            MxLF_m = mMxLF_m(LF)
        End Get
    End Property

    ReadOnly Property ExMx_m As MinMax
        Get
            ExMx_m = mExMx_m
        End Get
    End Property

    ReadOnly Property MyLF(ByVal LF As Byte) As MinMax
        Get
            MyLF = mMyLF(LF)
        End Get
    End Property

    ReadOnly Property ExMy As MinMax
        Get
            ExMy = mExMy
        End Get
    End Property

    ReadOnly Property MyLF_m(ByVal LF As Byte) As MinMax
        Get
            MyLF_m = mMyLF_m(LF)
        End Get
    End Property

    ReadOnly Property ExMy_m As MinMax
        Get
            ExMy_m = mExMy_m
        End Get
    End Property

    ReadOnly Property TVz(ByVal LF As Byte) As TrapezoidalLoad
        Get
            TVz = mTVz(LF)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the nodal ExVz accessor, KombiNr is used as stored, starting at 0. MinMax is 0 for
    ''' the minimum and 1 for the maximum, and the two arguments swap into (KombiNr, MinMax) order
    ''' for the array.
    ''' </summary>
    ReadOnly Property ExTVz(MinMax As Byte, ByVal KombiNr As Byte) As TrapezoidalLoad
        Get
            ExTVz = mExTVz(KombiNr, MinMax)
        End Get
    End Property

    ReadOnly Property TM(ByVal LF As Byte) As TrapezoidalLoad
        Get
            TM = mTM(LF)
        End Get
    End Property

    ReadOnly Property ExTM(MinMax As Byte, ByVal KombiNr As Byte) As TrapezoidalLoad
        Get
            ExTM = mExTM(KombiNr, MinMax)
        End Get
    End Property


    ReadOnly Property TMx(ByVal LF As Byte) As TrapezoidalLoad
        Get
            TMx = mTMx(LF)
        End Get
    End Property

    ReadOnly Property ExTMx(MinMax As Byte, ByVal KombiNr As Byte) As TrapezoidalLoad
        Get
            ExTMx = mExTMx(KombiNr, MinMax)
        End Get
    End Property


    ReadOnly Property TMy(ByVal LF As Byte) As TrapezoidalLoad
        Get
            TMy = mTMy(LF)
        End Get
    End Property

    ReadOnly Property ExTMy(MinMax As Byte, ByVal KombiNr As Byte) As TrapezoidalLoad
        Get
            ExTMy = mExTMy(KombiNr, MinMax)
        End Get
    End Property

    ReadOnly Property T_q_VzLF(ByVal LF As Byte) As MinMax
        Get
            T_q_VzLF = mT_q_VzLF(LF)
        End Get
    End Property

    ReadOnly Property ExT_q_Vz As MinMax
        Get
            ExT_q_Vz = mExT_q_Vz
        End Get
    End Property

    ReadOnly Property T_q_MLF(ByVal LF As Byte) As MinMax
        Get
            T_q_MLF = mT_q_MLF(LF)
        End Get
    End Property

    ReadOnly Property ExT_q_M As MinMax
        Get
            ExT_q_M = mExT_q_M
        End Get
    End Property


    ReadOnly Property T_q_MxLF(ByVal LF As Byte) As MinMax
        Get
            T_q_MxLF = mT_q_MxLF(LF)
        End Get
    End Property

    ReadOnly Property ExT_q_Mx As MinMax
        Get
            ExT_q_Mx = mExT_q_Mx
        End Get
    End Property

    ReadOnly Property T_q_MyLF(ByVal LF As Byte) As MinMax
        Get
            T_q_MyLF = mT_q_MyLF(LF)
        End Get
    End Property
    ReadOnly Property ExT_q_My As MinMax
        Get
            ExT_q_My = mExT_q_My
        End Get
    End Property

    ''' <summary>
    ''' Setting the type also recomputes m_vf, m_ye and m_xe through SetFixed, so vf, yE and xE only
    ''' hold values after TYP has been assigned.
    ''' </summary>
    Property TYP As eTypeLager
        Get
            TYP = mTyp
        End Get
        Set(ByVal Value As eTypeLager)
            mTyp = Value
            SetFixed(m_vf, m_ye, m_xe)     'Setzen, welche der Gelenke fest sind
        End Set
    End Property

    Property PreLager As Integer
        Get
            PreLager = mPreLager
        End Get
        Set(ByVal Value As Integer)
            mPreLager = Value
        End Set
    End Property

    Property PostLager As Integer
        Get
            PostLager = mPostLager
        End Get
        Set(ByVal Value As Integer)
            mPostLager = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored array itself, so writes through it change the reactions.
    ''' </summary>
    ReadOnly Property Vz As Double(,)
        Get
            Vz = mVz
        End Get
    End Property

    ReadOnly Property Vz(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            Vz = mVz(LF, Index)
        End Get
    End Property

    ''' <summary>
    ''' noteIndex and kombiNr are 1-based here and shift down by one for the 0-based combination and
    ''' note lists. Example: kombiNr = 1 and noteIndex = 3 read Combinations(0).Note(2). A minMax
    ''' other than Min or Max returns 0.
    ''' </summary>
    ReadOnly Property ExVz(ByVal minMax As Byte, ByVal noteIndex As Integer, ByVal kombiNr As Byte) As Double
        Get
            Select Case minMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExVz = CombinationValueList("Vz").Combinations(kombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExVz = CombinationValueList("Vz").Combinations(kombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property


    ReadOnly Property MX As Double(,)
        Get
            MX = mMX
        End Get
    End Property

    ReadOnly Property MX(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            MX = mMX(LF, Index)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as ExVz, on the Mx series.
    ''' </summary>
    ReadOnly Property ExMX(ByVal MinMax As Byte, ByVal noteIndex As Integer, ByVal KombiNr As Byte) As Double
        Get
            Select Case MinMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExMX = CombinationValueList("Mx").Combinations(KombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExMX = CombinationValueList("Mx").Combinations(KombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property


    ReadOnly Property MY As Double(,)
        Get
            MY = mMY
        End Get
    End Property

    ReadOnly Property MY(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            MY = mMY(LF, Index)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as ExVz, on the My series.
    ''' </summary>
    ReadOnly Property ExMY(ByVal MinMax As Byte, ByVal noteIndex As Integer, ByVal KombiNr As Byte) As Double
        Get
            Select Case MinMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExMY = CombinationValueList("My").Combinations(KombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExMY = CombinationValueList("My").Combinations(KombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property

    ReadOnly Property M As Double(,)
        Get
            M = mM
        End Get
    End Property

    ReadOnly Property M(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            M = mM(LF, Index)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as ExVz, on the M series.
    ''' </summary>
    ReadOnly Property ExM(ByVal MinMax As Byte, ByVal noteIndex As Integer, ByVal KombiNr As Byte) As Double
        Get
            Select Case MinMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExM = CombinationValueList("M").Combinations(KombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExM = CombinationValueList("M").Combinations(KombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property

    ReadOnly Property Vz_m As Double(,)
        Get
            Vz_m = mVz_m
        End Get
    End Property

    ReadOnly Property Vz_m(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            Vz_m = mVz_m(LF, Index)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as ExVz, on the per-metre Vz_m series.
    ''' </summary>
    ReadOnly Property ExVz_m(ByVal MinMax As Byte, ByVal noteIndex As Integer, ByVal KombiNr As Byte) As Double
        Get
            Select Case MinMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExVz_m = CombinationValueList("Vz_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExVz_m = CombinationValueList("Vz_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property

    ReadOnly Property MX_m As Double(,)
        Get
            MX_m = mMX_m
        End Get
    End Property

    ReadOnly Property MX_m(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            MX_m = mMX_m(LF, Index)
        End Get
    End Property

    ReadOnly Property ExMX_m(ByVal MinMax As Byte, ByVal noteIndex As Integer, ByVal KombiNr As Byte) As Double
        Get
            Select Case MinMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExMX_m = CombinationValueList("Mx_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExMX_m = CombinationValueList("Mx_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property

    ReadOnly Property MY_m As Double(,)
        Get
            MY_m = mMY_m
        End Get
    End Property

    ReadOnly Property MY_m(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            MY_m = mMY_m(LF, Index)
        End Get
    End Property

    ReadOnly Property ExMY_m(ByVal MinMax As Byte, ByVal noteIndex As Integer, ByVal KombiNr As Byte) As Double
        Get
            Select Case MinMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExMY_m = CombinationValueList("My_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExMY_m = CombinationValueList("My_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property

    ReadOnly Property M_m As Double(,)
        Get
            M_m = mM_m
        End Get
    End Property

    ReadOnly Property M_m(ByVal LF As Byte, ByVal Index As Integer) As Double
        Get
            M_m = mM_m(LF, Index)
        End Get
    End Property

    ReadOnly Property ExM_M(ByVal MinMax As Byte, ByVal noteIndex As Integer, ByVal KombiNr As Byte) As Double
        Get
            Select Case MinMax
                Case CInt(FemCombinationValues.ValueType.Min)
                    ExM_M = CombinationValueList("M_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Min
                Case CInt(FemCombinationValues.ValueType.Max)
                    ExM_M = CombinationValueList("M_m").Combinations(KombiNr - 1).Note(noteIndex - 1).Max
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Because slot 0 is a placeholder, this upper bound equals the number of nodes added, and
    ''' nodes run from 1 to Count. Example: three Add calls after clear give Count = 3.
    ''' </summary>
    ReadOnly Property Count As Integer
        Get
            Count = mKnoten.GetUpperBound(0)
        End Get
    End Property

    ReadOnly Property KnotenNr(ByVal Index As Integer) As Integer
        Get
            KnotenNr = mKnoten(Index)
        End Get
    End Property

    ReadOnly Property Node(ByVal index As Integer) As FiniteElemente.KnotenType
        Get
            ' An index outside 1 to Count returns Nothing instead of throwing.
            If index > Me.Count Or index < 1 Then Return Nothing
            Node = Me.FEM.Knoten(mKnoten(index))
        End Get
    End Property

    ReadOnly Property StartNode As FiniteElemente.KnotenType
        Get
            ' Nothing while no node has been added.
            If Me.Count < 1 Then Return Nothing
            StartNode = FEM.Knoten(mKnoten(1))
        End Get
    End Property
    ReadOnly Property EndNode As FiniteElemente.KnotenType
        Get
            If Me.Count < 1 Then Return Nothing
            EndNode = FEM.Knoten(mKnoten(Me.Count))
        End Get
    End Property

    ''' <summary>
    ''' Write-only switches read by SetSupportReaction; they only affect reactions stored after they
    ''' are set.
    ''' </summary>
    WriteOnly Property PresageChange_Vz As Boolean
        Set(value As Boolean)
            mPresageChange_Vz = value
        End Set
    End Property
    WriteOnly Property PresageChange_MX As Boolean
        Set(value As Boolean)
            mPresageChange_MX = value
        End Set
    End Property
    WriteOnly Property PresageChange_MY As Boolean
        Set(value As Boolean)
            mPresageChange_MY = value
        End Set
    End Property

    ReadOnly Property SumVz_neg_End As Double
        Get
            SumVz_neg_End = mSumVz_neg_End
        End Get
    End Property

    ReadOnly Property SumVz_pos As Double
        Get
            SumVz_pos = mSumVz_pos
        End Get
    End Property

    ReadOnly Property SumVz_neg_Begin As Double
        Get
            SumVz_neg_Begin = mSumVz_neg_Begin
        End Get
    End Property

    ''' <summary>
    ''' Values written by SetFixed when TYP is set, each 0 or 1.
    ''' </summary>
    Public ReadOnly Property vf As Byte
        Get
            Return m_vf
        End Get
    End Property

    Public ReadOnly Property yE As Byte
        Get
            Return m_ye
        End Get
    End Property

    Public ReadOnly Property xE As Byte
        Get
            Return m_xe
        End Get
    End Property

    ''' <summary>
    ''' Straight-line plan distance between the first and the last node, ignoring the nodes in
    ''' between. Example: nodes at (0,0) and (3,4) give 5.
    ''' </summary>
    Public ReadOnly Property l As Double
        Get
            Return System.Math.Sqrt((FEM.Knoten(mKnoten(1)).X - FEM.Knoten(mKnoten(Me.Count)).X) ^ 2 + (FEM.Knoten(mKnoten(1)).Y - FEM.Knoten(mKnoten(Me.Count)).Y) ^ 2)
        End Get
    End Property

    ''' <summary>
    ''' Only a positive value has any effect in SetSupportReaction.
    ''' </summary>
    Public Property OffSet_MX As Double
        Get
            Return _OffSet_MX
        End Get
        Set(ByVal value As Double)
            _OffSet_MX = value
        End Set
    End Property

    Public Property OffSet_MY As Double
        Get
            Return _OffSet_MY
        End Get
        Set(ByVal value As Double)
            _OffSet_MY = value
        End Set
    End Property
#End Region

#Region "Private Property"
    ''' <summary>
    ''' Written only through SetFixed from the TYP setter, and 0 until then.
    ''' </summary>
    Private m_vf As Byte               'fixe Verschiebung    ( = 1 ; = 0 )
    Private m_ye As Byte               'verdrehfeder
    Private m_xe As Byte               'verdrehfeder
#End Region

#Region "Public Function"

    ''' <summary>
    ''' Starts with an empty node list, neighbour indices of -1 and an empty combination dictionary.
    ''' </summary>
    Sub New()
        clear()
    End Sub


    ''' <summary>
    ''' Resets the nodes, nodal arrays, neighbours, sign switches, sums and cut indices, and empties
    ''' the dictionary so SetExtremeValues can add its keys again. The per-load-case MinMax and
    ''' trapezoid arrays, the offsets, TYP and mCut_FromAnotherBearing keep their values.
    ''' </summary>
    Sub clear()
        ' Index 0 is never a real node; Add appends from index 1.
        ReDim mKnoten(0)
        ReDim mVz(0, 0)                               'Aufnehmbare Zugkräfte für die verschiedenen Lastfälle 
        ReDim mMX(0, 0)                               'Aufnehmbare Drehmomment um die X-Achse 
        ReDim mMY(0, 0)                               'Aufnehmbare Drehmomment um die Y-Achse 
        ReDim mM(0, 0)                               'Resultierendes Drehmoment
        ReDim mVz_m(0, 0)                            'Druckkräfte, Kräfte pro laufenden Meter
        ReDim mMX_m(0, 0)                            'Drehmoment um die X-Achse, pro laufenden Meter
        ReDim mMY_m(0, 0)                            'Drehmoment um die Yü-Achse, pro laufenden Meter
        ReDim mM_m(0, 0)                             'Resultierendes Drehmoment pro lfm
        mPreLager = -1
        mPostLager = -1
        mPresageChange_Vz = False
        mPresageChange_MX = False
        mPresageChange_MY = False

        mSumVz_neg_Begin = 0
        mSumVz_neg_End = 0
        mSumVz_pos = 0
        mDef_q = 0
        mDef_M = 0
        mSignChange_q = False
        mSignChange_M = False

        mCut_Bearing = 0
        mCut_FromBearing = 0

        mCombinationValueList.Clear()
    End Sub

    ''' <summary>
    ''' Appends at UBound + 1, so after clear the first node lands at index 1. The arrays sized by
    ''' SetMemory do not grow with the node list, so SetMemory has to follow the last Add.
    ''' </summary>
    Sub Add(ByVal KnotenNr As Integer)
        Dim Index As Integer = UBound(mKnoten) + 1
        ReDim Preserve mKnoten(Index)
        mKnoten(Index) = KnotenNr
    End Sub

    ''' <summary>
    ''' Splits a reaction at an end node that this bearing shares with the neighbouring bearing
    ''' NrLager. Example: this bearing GelXRi, neighbour GelYRi, MX = 4, MY = 6 stores mMX = 0 and
    ''' mMY = 6, while two GelXRi bearings store 2 and 3. In an empty branch (either side EGel), mMX
    ''' and mMY keep whatever that slot already held.
    ''' </summary>
    Private Sub Set_Force_BeginEnd(ByVal LF As Integer, ByVal Index As Integer, ByVal NrLager As Integer, ByVal Vz As Double, ByVal MY As Double, ByVal MX As Double)
        ' Vz is halved for every type combination, so both bearings meeting at the node carry
        ' half; example Vz = 10 stores 5.
        mVz(LF, Index) = Vz / 2

        Select Case mTyp
            ' This bearing is clamped in at least one direction: a clamped neighbour shares the
            ' moments equally, and a hinged neighbour leaves the full moments here.
            Case eTypeLager.VEinSp, eTypeLager.VEinSpXRi, eTypeLager.VEinSpYRi, eTypeLager.EVEinSpXRi, eTypeLager.EVEinSpYRi
                Select Case Bearing.Bearing(NrLager).TYP
                    Case eTypeLager.EGel
                    Case eTypeLager.VEinSp, eTypeLager.VEinSpXRi, eTypeLager.VEinSpYRi, eTypeLager.EVEinSpXRi, eTypeLager.EVEinSpYRi
                        mMX(LF, Index) = MX / 2
                        mMY(LF, Index) = MY / 2
                    Case eTypeLager.GelXRi
                        mMX(LF, Index) = MX
                        mMY(LF, Index) = MY
                    Case eTypeLager.GelYRi
                        mMX(LF, Index) = MX
                        mMY(LF, Index) = MY
                End Select
            ' This bearing is hinged in x: moments are kept, halved, only against another GelXRi,
            ' and a GelYRi neighbour leaves the full MY here.
            Case eTypeLager.GelXRi
                Select Case Bearing.Bearing(NrLager).TYP
                    Case eTypeLager.EGel
                    Case eTypeLager.VEinSp, eTypeLager.VEinSpXRi, eTypeLager.VEinSpYRi, eTypeLager.EVEinSpXRi, eTypeLager.EVEinSpYRi
                        mMX(LF, Index) = 0
                        mMY(LF, Index) = 0
                    Case eTypeLager.GelXRi
                        mMX(LF, Index) = MX / 2
                        mMY(LF, Index) = MY / 2
                    Case eTypeLager.GelYRi
                        mMX(LF, Index) = 0
                        mMY(LF, Index) = MY
                End Select
            ' Mirror of the GelXRi branch with the roles of MX and MY swapped.
            Case eTypeLager.GelYRi
                Select Case Bearing.Bearing(NrLager).TYP
                    Case eTypeLager.EGel

                    Case eTypeLager.VEinSp, eTypeLager.VEinSpXRi, eTypeLager.VEinSpYRi, eTypeLager.EVEinSpXRi, eTypeLager.EVEinSpYRi
                        mMX(LF, Index) = 0
                        mMY(LF, Index) = 0
                    Case eTypeLager.GelXRi
                        mMX(LF, Index) = MX
                        mMY(LF, Index) = 0
                    Case eTypeLager.GelYRi
                        mMX(LF, Index) = MX / 2
                        mMY(LF, Index) = MY / 2
                End Select
            Case eTypeLager.EGel

        End Select
    End Sub

    ''' <summary>
    ''' Stores the reaction of one node for load case LF in a fixed order: eccentricity moments are
    ''' added first, then signs are reversed, then end nodes may be split with a neighbour, and
    ''' finally mM is chosen from MX or MY by type.
    ''' </summary>
    Sub SetSupportReaction(ByVal LF As Integer, ByVal noteIndex As Integer, ByVal Vz As Double, ByVal MY As Double, ByVal MX As Double)

        'Offset 
        Dim Offset_Moment_X As Double
        Dim Offset_Moment_Y As Double
        ' Adds the vertical force times the lever arm. Example: Vz = 10 and OffSet_MX = 0.2 add 2
        ' to MX, while zero or negative offsets add nothing.
        If ((OffSet_MX > 0)) Then
            Offset_Moment_X = Vz * OffSet_MX
            MX += Offset_Moment_X
        End If
        If ((OffSet_MY > 0)) Then
            Offset_Moment_Y = Vz * OffSet_MY
            MY += Offset_Moment_Y
        End If


        'Presage (reverse Sign)
        If mPresageChange_Vz Then Vz = -Vz
        ' Reversal comes after the offsets, so an offset moment flips together with the moment it
        ' was added to.
        If mPresageChange_MX Then MX = -MX
        If mPresageChange_MY Then MY = -MY

        'Give Value for first and last Note
        Select Case noteIndex
            ' With Count = 1 the single node matches this first case, so only mPreLager is
            ' consulted.
            Case 1
                If mPreLager >= 0 Then     'Evaluate the support reaction, define if the Bearing is the first note of the bearing.
                    Set_Force_BeginEnd(LF, noteIndex, mPreLager, Vz, MY, MX)
                Else
                    mVz(LF, noteIndex) = Vz
                    mMX(LF, noteIndex) = MX
                    mMY(LF, noteIndex) = MY
                End If
            ' The last node is shared with the following bearing when mPostLager is 0 or more.
            Case Me.Count
                If mPostLager >= 0 Then
                    Set_Force_BeginEnd(LF, noteIndex, mPostLager, Vz, MY, MX)
                Else
                    mVz(LF, noteIndex) = Vz
                    mMX(LF, noteIndex) = MX
                    mMY(LF, noteIndex) = MY
                End If
            ' Inner nodes belong to this bearing alone and keep the full values.
            Case Else
                mVz(LF, noteIndex) = Vz
                mMX(LF, noteIndex) = MX
                mMY(LF, noteIndex) = MY

        End Select

        ' In debug mode any splitting done above is overwritten, and the full values are stored
        ' for every node.
        If Bearing.DebugModus Then
            mVz(LF, noteIndex) = Vz
            mMX(LF, noteIndex) = MX
            mMY(LF, noteIndex) = MY
        End If

        ' mM takes the moment about the clamped axis: MX for the x-clamped types, MY for the
        ' y-clamped types, and 0 for hinged or other types. For VEinSp it is left as it was.
        Select Case mTyp
            Case eTypeLager.VEinSpXRi, eTypeLager.EVEinSpXRi
                mM(LF, noteIndex) = mMX(LF, noteIndex)
            Case eTypeLager.VEinSpYRi, eTypeLager.EVEinSpYRi
                mM(LF, noteIndex) = mMY(LF, noteIndex)
            Case eTypeLager.VEinSp
            Case Else
                mM(LF, noteIndex) = 0
        End Select
    End Sub

    'Kennzeichnung, ob es sich bei dem Lager um ein Fest-, Los- oder Loslager handelt
    Private Sub SetFixed(ByRef vf As Byte, ByRef yE As Byte, ByRef xE As Byte)
        ' Writes the three flags ByRef; the TYP setter is the only caller and passes m_vf, m_ye
        ' and m_xe. Each listed type sets vf to 1, x-clamped types also set xE, y-clamped types
        ' also set yE, and VEinSp sets all three. A value outside the eight base members sets all
        ' three to 0.
        Select Case mTyp
            Case eTypeLager.VEinSp
                vf = 1
                yE = 1
                xE = 1
            Case eTypeLager.VEinSpXRi, eTypeLager.EVEinSpXRi
                vf = 1
                yE = 0
                xE = 1
            Case eTypeLager.VEinSpYRi, eTypeLager.EVEinSpYRi
                vf = 1
                yE = 1
                xE = 0
            Case eTypeLager.GelXRi
                vf = 1
                yE = 0
                xE = 0
            Case eTypeLager.GelYRi
                vf = 1
                yE = 0
                xE = 0
            Case eTypeLager.EGel
                vf = 1
                yE = 0
                xE = 0
            Case Else
                vf = 0
                yE = 0
                xE = 0
        End Select
    End Sub


    ''' <summary>
    ''' Converts the nodal values of load case LF to values per running metre by dividing each value
    ''' by its tributary length. An inner node takes half the segment on each side; the two end
    ''' nodes take only one half segment. Example: nodes at 0, 1 and 3 m give widths 0.5, 1.5 and
    ''' 1.0, so Vz = 3 at the middle node becomes 2 per metre.
    ''' </summary>
    Sub SetForcesPerLinealMeter(ByVal LF As Integer)
        Dim Index As Integer
        Dim Breite As Double

        ' Single-node types have no length, so the value at node 1 is copied unchanged as its
        ' per-metre value.
        If mTyp = eTypeLager.EGel Or _
            mTyp = eTypeLager.EVEinSpXRi Or mTyp = eTypeLager.EVEinSpYRi Then
            mVz_m(LF, 1) = mVz(LF, 1)
            mMX_m(LF, 1) = mMX(LF, 1)
            mMY_m(LF, 1) = mMY(LF, 1)
            mM_m(LF, 1) = mM(LF, 1)
        Else
            'Pfosten Anfang
            Index = 1
            ' The other types need at least two nodes here, because node Index + 1 is read.
            Breite = 0.5 * System.Math.Sqrt((FEM.Knoten(mKnoten(Index + 1)).X - FEM.Knoten(mKnoten(Index)).X) ^ 2 + (FEM.Knoten(mKnoten(Index + 1)).Y - FEM.Knoten(mKnoten(Index)).Y) ^ 2)
            mVz_m(LF, Index) = mVz(LF, Index) / Breite
            mMX_m(LF, Index) = mMX(LF, Index) / Breite
            mMY_m(LF, Index) = mMY(LF, Index) / Breite
            mM_m(LF, Index) = mM(LF, Index) / Breite

            'Pfosten Mitte
            For Index = 2 To Me.Count - 1
                ' Half of the previous segment plus half of the next one.
                Breite = 0.5 * (System.Math.Sqrt((FEM.Knoten(mKnoten(Index)).X - FEM.Knoten(mKnoten(Index - 1)).X) ^ 2 + (FEM.Knoten(mKnoten(Index)).Y - FEM.Knoten(mKnoten(Index - 1)).Y) ^ 2) + _
                                           System.Math.Sqrt((FEM.Knoten(mKnoten(Index + 1)).X - FEM.Knoten(mKnoten(Index)).X) ^ 2 + (FEM.Knoten(mKnoten(Index + 1)).Y - FEM.Knoten(mKnoten(Index)).Y) ^ 2))
                mVz_m(LF, Index) = mVz(LF, Index) / Breite
                mMX_m(LF, Index) = mMX(LF, Index) / Breite
                mMY_m(LF, Index) = mMY(LF, Index) / Breite
                mM_m(LF, Index) = mM(LF, Index) / Breite
            Next Index


            'Pfosten Ende
            Index = Me.Count
            Breite = 0.5 * System.Math.Sqrt((FEM.Knoten(mKnoten(Index)).X - FEM.Knoten(mKnoten(Index - 1)).X) ^ 2 + (FEM.Knoten(mKnoten(Index)).Y - FEM.Knoten(mKnoten(Index - 1)).Y) ^ 2)
            mVz_m(LF, Index) = mVz(LF, Index) / Breite
            mMX_m(LF, Index) = mMX(LF, Index) / Breite
            mMY_m(LF, Index) = mMY(LF, Index) / Breite
            mM_m(LF, Index) = mM(LF, Index) / Breite

        End If

    End Sub

    ''' <summary>
    ''' Scans every node of each load case 1 to FEM.maxLF for the smallest and largest value of each
    ''' series, then copies the combination envelopes and classifies the bearing. SetMemory, the
    ''' per-metre conversion and SetExtremeValues must have run first, since this reads the _m
    ''' arrays and all eight dictionary keys.
    ''' </summary>
    Sub Set_MinMax()
        Dim Index As Integer
        For LF As Integer = 1 To FEM.maxLF
            ' Seeds each range with node 1 so the loop can start at node 2. With Count = 1 the
            ' loop does not run, and min and max both equal node 1.
            mVzLF(LF).Max = mVz(LF, 1)
            mVzLF(LF).Min = mVz(LF, 1)
            mVzLF_m(LF).Max = mVz_m(LF, 1)
            mVzLF_m(LF).Min = mVz_m(LF, 1)
            mMLF(LF).Max = mM(LF, 1)
            mMLF(LF).Min = mM(LF, 1)
            mMLF_m(LF).Max = mM_m(LF, 1)
            mMLF_m(LF).Min = mM_m(LF, 1)
            mMxLF(LF).Max = mMX(LF, 1)
            mMxLF(LF).Min = mMX(LF, 1)
            mMxLF_m(LF).Max = mMX_m(LF, 1)
            mMxLF_m(LF).Min = mMX_m(LF, 1)
            mMyLF(LF).Max = mMY(LF, 1)
            mMyLF(LF).Min = mMY(LF, 1)
            mMyLF_m(LF).Max = mMY_m(LF, 1)
            mMyLF_m(LF).Min = mMY_m(LF, 1)
            For Index = 2 To Me.Count
                If (mVz(LF, Index) > mVzLF(LF).Max) Then mVzLF(LF).Max = mVz(LF, Index)
                If (mVz(LF, Index) < mVzLF(LF).Min) Then mVzLF(LF).Min = mVz(LF, Index)
                If (mVz_m(LF, Index) > mVzLF_m(LF).Max) Then mVzLF_m(LF).Max = mVz_m(LF, Index)
                If (mVz_m(LF, Index) < mVzLF_m(LF).Min) Then mVzLF_m(LF).Min = mVz_m(LF, Index)
                If (mM(LF, Index) > mMLF(LF).Max) Then mMLF(LF).Max = mM(LF, Index)
                If (mM(LF, Index) < mMLF(LF).Min) Then mMLF(LF).Min = mM(LF, Index)
                If (mM_m(LF, Index) > mMLF_m(LF).Max) Then mMLF_m(LF).Max = mM_m(LF, Index)
                If (mM_m(LF, Index) < mMLF_m(LF).Min) Then mMLF_m(LF).Min = mM_m(LF, Index)
                If (mMX(LF, Index) > mMxLF(LF).Max) Then mMxLF(LF).Max = mMX(LF, Index)
                If (mMX(LF, Index) < mMxLF(LF).Min) Then mMxLF(LF).Min = mMX(LF, Index)
                If (mMX_m(LF, Index) > mMxLF_m(LF).Max) Then mMxLF_m(LF).Max = mMX_m(LF, Index)
                If (mMX_m(LF, Index) < mMxLF_m(LF).Min) Then mMxLF_m(LF).Min = mMX_m(LF, Index)
                If (mMY(LF, Index) > mMyLF(LF).Max) Then mMyLF(LF).Max = mMY(LF, Index)
                If (mMY(LF, Index) < mMyLF(LF).Min) Then mMyLF(LF).Min = mMY(LF, Index)
                If (mMY_m(LF, Index) > mMyLF_m(LF).Max) Then mMyLF_m(LF).Max = mMY_m(LF, Index)
                If (mMY_m(LF, Index) < mMyLF_m(LF).Min) Then mMyLF_m(LF).Min = mMY_m(LF, Index)
            Next Index
        Next LF

        ' The envelopes over all combinations come from the combination objects, not from the
        ' per-load-case scan above.
        mExVz = mCombinationValueList("Vz").ExValue
        mExVz_m = mCombinationValueList("Vz_m").ExValue
        mExM = mCombinationValueList("M").ExValue
        mExM_m = mCombinationValueList("M_m").ExValue
        mExMx = mCombinationValueList("Mx").ExValue
        mExMx_m = mCombinationValueList("Mx_m").ExValue
        mExMy = mCombinationValueList("My").ExValue
        mExMy_m = mCombinationValueList("My_m").ExValue

        ' Runs last because it reads the Ex fields just set.
        Get_Determinant_InternalForce()
    End Sub

    ''' <summary>
    ''' True only when one value is strictly positive and the other strictly negative; a zero on
    ''' either side counts as no change. Example: (3, -2) gives True and (0, -2) gives False.
    ''' </summary>
    Private Function IsSignChange(ByVal Val_1 As Double, ByVal Val_2 As Double) As Boolean
        IsSignChange = Not (Val_1 >= 0 And Val_2 >= 0 Or Val_1 <= 0 And Val_2 <= 0)
    End Function

    ''' <summary>
    ''' Classifies the bearing by the distance between its first and last node and derives the
    ''' governing values. Point bearings use whole-node envelopes and sums over nodes; longer
    ''' bearings use the per-metre envelopes.
    ''' </summary>
    Private Sub Get_Determinant_InternalForce()
        Dim Diff_X As Double
        Dim Diff_Y As Double


        mSignChange_q = False
        mSignChange_M = False
        Diff_X = FEM.Knoten(mKnoten(1)).X - FEM.Knoten(mKnoten(Me.Count)).X
        Diff_Y = FEM.Knoten(mKnoten(1)).Y - FEM.Knoten(mKnoten(Me.Count)).Y
        ' Example: ends at (0,0) and (0.6,0.6) are 0.849 apart after rounding, so the bearing is a
        ' point bearing.
        If System.Math.Round(System.Math.Sqrt(Diff_X ^ 2 + Diff_Y ^ 2), 3) <= Length_PointBearing Then
            mLastTyp = eLastTyp.e_Einzellast

            mSignChange_q = IsSignChange(mExVz.Max, mExVz.Min)
            mSignChange_M = IsSignChange(mExM.Max, mExM.Min)

            Call Cal_SumExVz_pos()
            Call Cal_SumExVz_neg()
            ' Picks the sum with the larger magnitude, and on a tie the negative sum wins.
            ' Example: a positive sum of 8 and a negative sum of -10 give mDef_q = -10.
            If System.Math.Abs(mSumVz_pos) > System.Math.Abs(mSumVz_neg) Then
                mDef_q = mSumVz_pos
            Else
                mDef_q = mSumVz_neg
            End If

            Call Cal_SumExM_pos()
            Call Cal_SumExM_neg()
            If System.Math.Abs(mSumM_pos) > System.Math.Abs(mSumM_neg) Then
                mDef_M = mSumM_pos

            Else
                mDef_M = mSumM_neg
            End If
        Else
            mLastTyp = eLastTyp.e_Streckenlast
            ' Same rule on the per-metre envelope: Max 4 and Min -6 give -6, and on equal
            ' magnitude Min wins.
            If System.Math.Abs(mExVz_m.Max) > System.Math.Abs(mExVz_m.Min) Then
                mDef_q = mExVz_m.Max
            Else
                mDef_q = mExVz_m.Min
            End If

            If System.Math.Abs(mExM_m.Max) > System.Math.Abs(mExM_m.Min) Then
                mDef_M = mExM_m.Max
            Else
                mDef_M = mExM_m.Min
            End If

            mSignChange_q = IsSignChange(mExVz_m.Max, mExVz_m.Min)
            mSignChange_M = IsSignChange(mExM_m.Max, mExM_m.Min)

        End If
    End Sub

    ''' <summary>
    ''' Replaces the nodal values of load case LF by one linear load over the bearing with the same
    ''' resultant R and the same lever arm lR from the first node. With L the first-to-last
    ''' distance, q1 = R/L·(4 - 6·lR/L) and q2 = 2R/L - q1, so (q1 + q2)/2·L = R. Example: values 0,
    ''' 0, 3 at 0, 1, 2 m give R = 3, lR = 2, q1 = -3 and q2 = 6.
    ''' </summary>
    Sub SetTrapezoidalLoad(ByVal LF As Integer)
        Dim Index As Integer
        Dim Laenge As Double
        Dim Summe_Vz As Double
        Dim Summe_M As Double
        Dim Summe_MX As Double
        Dim Summe_MY As Double
        Dim Laenge_Ges As Double

        ' R is reset and summed again on every call, so rerunning the routine for the same load
        ' case does not accumulate.
        mTVz(LF).R = 0
        mTM(LF).R = 0
        mTMx(LF).R = 0
        mTMy(LF).R = 0
        Summe_Vz = 0
        Summe_M = 0
        Summe_MX = 0
        Summe_MY = 0

        If Me.Count > 1 Then

            For Index = 1 To Me.Count
                mTVz(LF).R += mVz(LF, Index)
                mTM(LF).R += mM(LF, Index)
                mTMx(LF).R += mMX(LF, Index)
                mTMy(LF).R += mMY(LF, Index)
            Next Index

            For Index = 2 To Me.Count
                ' Distances are measured straight from node 1, not along the chain of nodes, so
                ' node 1 itself adds nothing to the moment sums.
                Laenge = System.Math.Sqrt((FEM.Knoten(mKnoten(Index)).X - FEM.Knoten(mKnoten(1)).X) ^ 2 + (FEM.Knoten(mKnoten(Index)).Y - FEM.Knoten(mKnoten(1)).Y) ^ 2)
                Summe_Vz += Laenge * mVz(LF, Index)
                Summe_M += Laenge * mM(LF, Index)
                Summe_MX += Laenge * mMX(LF, Index)
                Summe_MY += Laenge * mMY(LF, Index)
            Next Index

            Laenge_Ges = System.Math.Sqrt((FEM.Knoten(mKnoten(1)).X - FEM.Knoten(mKnoten(Me.Count)).X) ^ 2 + (FEM.Knoten(mKnoten(1)).Y - FEM.Knoten(mKnoten(Me.Count)).Y) ^ 2)
            ' When the resultant's magnitude is 0.01 or less, lR, q1 and q2 are not written in
            ' this call, which also avoids dividing by a near-zero R.
            If System.Math.Abs(mTVz(LF).R) > 0.01 Then
                mTVz(LF).lR = Summe_Vz / mTVz(LF).R
                mTVz(LF).q1 = mTVz(LF).R / Laenge_Ges * (4 - 6 * mTVz(LF).lR / Laenge_Ges)
                mTVz(LF).q2 = 2 * mTVz(LF).R / Laenge_Ges - mTVz(LF).q1
            End If

            If System.Math.Abs(mTM(LF).R) > 0.01 Then
                mTM(LF).lR = Summe_M / mTM(LF).R
                mTM(LF).q1 = mTM(LF).R / Laenge_Ges * (4 - 6 * mTM(LF).lR / Laenge_Ges)
                mTM(LF).q2 = 2 * mTM(LF).R / Laenge_Ges - mTM(LF).q1
            End If

            If System.Math.Abs(mTMx(LF).R) > 0.01 Then
                mTMx(LF).lR = Summe_MX / mTMx(LF).R
                mTMx(LF).q1 = mTMx(LF).R / Laenge_Ges * (4 - 6 * mTMx(LF).lR / Laenge_Ges)
                mTMx(LF).q2 = 2 * mTMx(LF).R / Laenge_Ges - mTMx(LF).q1
            End If

            If System.Math.Abs(mTMy(LF).R) > 0.01 Then
                mTMy(LF).lR = Summe_MY / mTMy(LF).R
                mTMy(LF).q1 = mTMy(LF).R / Laenge_Ges * (4 - 6 * mTMy(LF).lR / Laenge_Ges)
                mTMy(LF).q2 = 2 * mTMy(LF).R / Laenge_Ges - mTMy(LF).q1
            End If
        Else
            ' A single node has no length, so q1 takes the nodal value and q2 is not written.
            mTVz(LF).q1 = mVz(LF, 1)
            mTMx(LF).q1 = mMX(LF, 1)
            mTMy(LF).q1 = mMY(LF, 1)
            mTM(LF).q1 = mM(LF, 1)
        End If

        'Werte einschreiben
        Get_MinMax_TR(mTVz(LF).q1, mTVz(LF).q2, mT_q_VzLF(LF).Min, mT_q_VzLF(LF).Max)
        ' Records the min and max of each trapezoid's two ordinates for this load case.
        Get_MinMax_TR(mTM(LF).q1, mTM(LF).q2, mT_q_MLF(LF).Min, mT_q_MLF(LF).Max)
        Get_MinMax_TR(mTMx(LF).q1, mTMx(LF).q2, mT_q_MxLF(LF).Min, mT_q_MxLF(LF).Max)
        Get_MinMax_TR(mTMy(LF).q1, mTMy(LF).q2, mT_q_MyLF(LF).Min, mT_q_MyLF(LF).Max)

    End Sub

    ''' <summary>
    ''' For each combination, fits the same trapezoid as SetTrapezoidalLoad twice: from the minimum
    ''' nodal values (column 0) and from the maximum ones (column 1). It then folds the end
    ''' ordinates into the mExT_q envelopes. The number of combinations comes from the Vz series,
    ''' and SetMemory must have sized the mExT arrays with at least that many rows.
    ''' </summary>
    Private Sub Set_ExTrapez()
        For KombiNr As Integer = 0 To CombinationValueList("Vz").Combinations.Count - 1
            mExTVz(KombiNr, 0).R = 0
            mExTM(KombiNr, 0).R = 0
            mExTMx(KombiNr, 0).R = 0
            mExTMy(KombiNr, 0).R = 0
            mExTVz(KombiNr, 1).R = 0
            mExTM(KombiNr, 1).R = 0
            mExTMx(KombiNr, 1).R = 0
            mExTMy(KombiNr, 1).R = 0

            If Me.Count > 1 Then
                For minMax As Integer = 0 To 1
                    Dim Index As Integer
                    ' The loop counter serves as the array column and, cast to ValueType, selects
                    ' the combination value to read.
                    Dim valueIndex As FemCombinationValues.ValueType = CType(minMax, FemCombinationValues.ValueType)

                    Dim Laenge As Double
                    Dim Summe_Vz As Double = 0
                    Dim Summe_M As Double = 0
                    Dim Summe_MX As Double = 0
                    Dim Summe_MY As Double = 0

                    ' R is the combined value the combination reports for the selected Min or Max.
                    ' The nodal sums below read Note(Index - 1, ...) because notes are 0-based
                    ' while nodes start at 1.
                    mExTVz(KombiNr, minMax).R = CombinationValueList("Vz").Combinations(KombiNr)(valueIndex)
                    mExTM(KombiNr, minMax).R = CombinationValueList("M").Combinations(KombiNr)(valueIndex)
                    mExTMx(KombiNr, minMax).R = CombinationValueList("Mx").Combinations(KombiNr)(valueIndex)
                    mExTMy(KombiNr, minMax).R = CombinationValueList("My").Combinations(KombiNr)(valueIndex)

                    For Index = 2 To Me.Count
                        Laenge = System.Math.Sqrt((FEM.Knoten(mKnoten(Index)).X - FEM.Knoten(mKnoten(1)).X) ^ 2 + (FEM.Knoten(mKnoten(Index)).Y - FEM.Knoten(mKnoten(1)).Y) ^ 2)
                        Summe_Vz += Laenge * CombinationValueList("Vz").Combinations(KombiNr).Note(Index - 1, valueIndex)
                        Summe_M += Laenge * CombinationValueList("M").Combinations(KombiNr).Note(Index - 1, valueIndex)
                        Summe_MX += Laenge * CombinationValueList("Mx").Combinations(KombiNr).Note(Index - 1, valueIndex)
                        Summe_MY += Laenge * CombinationValueList("My").Combinations(KombiNr).Note(Index - 1, valueIndex)
                    Next Index

                    Dim Laenge_Ges As Double = System.Math.Sqrt((FEM.Knoten(mKnoten(1)).X - FEM.Knoten(mKnoten(Me.Count)).X) ^ 2 + (FEM.Knoten(mKnoten(1)).Y - FEM.Knoten(mKnoten(Me.Count)).Y) ^ 2)
                    ' Same 0.01 guard against a near-zero resultant as in SetTrapezoidalLoad.
                    If System.Math.Abs(mExTVz(KombiNr, minMax).R) > 0.01 Then
                        mExTVz(KombiNr, minMax).lR = Summe_Vz / mExTVz(KombiNr, minMax).R
                        mExTVz(KombiNr, minMax).q1 = mExTVz(KombiNr, minMax).R / Laenge_Ges * (4 - 6 * mExTVz(KombiNr, minMax).lR / Laenge_Ges)
                        mExTVz(KombiNr, minMax).q2 = 2 * mExTVz(KombiNr, minMax).R / Laenge_Ges - mExTVz(KombiNr, minMax).q1
                    End If

                    If System.Math.Abs(mExTM(KombiNr, minMax).R) > 0.01 Then
                        mExTM(KombiNr, minMax).lR = Summe_M / mExTM(KombiNr, minMax).R
                        mExTM(KombiNr, minMax).q1 = mExTM(KombiNr, minMax).R / Laenge_Ges * (4 - 6 * mExTM(KombiNr, minMax).lR / Laenge_Ges)
                        mExTM(KombiNr, minMax).q2 = 2 * mExTM(KombiNr, minMax).R / Laenge_Ges - mExTM(KombiNr, minMax).q1
                    End If

                    If System.Math.Abs(mExTMx(KombiNr, minMax).R) > 0.01 Then
                        mExTMx(KombiNr, minMax).lR = Summe_MX / mExTMx(KombiNr, minMax).R
                        mExTMx(KombiNr, minMax).q1 = mExTMx(KombiNr, minMax).R / Laenge_Ges * (4 - 6 * mExTMx(KombiNr, minMax).lR / Laenge_Ges)
                        mExTMx(KombiNr, minMax).q2 = 2 * mExTMx(KombiNr, minMax).R / Laenge_Ges - mExTMx(KombiNr, minMax).q1
                    End If

                    If System.Math.Abs(mExTMy(KombiNr, minMax).R) > 0.01 Then
                        mExTMy(KombiNr, minMax).lR = Summe_MY / mExTMy(KombiNr, minMax).R
                        mExTMy(KombiNr, minMax).q1 = mExTMy(KombiNr, minMax).R / Laenge_Ges * (4 - 6 * mExTMy(KombiNr, minMax).lR / Laenge_Ges)
                        mExTMy(KombiNr, minMax).q2 = 2 * mExTMy(KombiNr, minMax).R / Laenge_Ges - mExTMy(KombiNr, minMax).q1
                    End If

                Next minMax
            Else
                ' For a single node only q1 of the minimum column is written, taken from the
                ' combination's Min value.
                mExTVz(KombiNr, 0).q1 = CombinationValueList("Vz").Combinations(KombiNr)(FemCombinationValues.ValueType.Min)
                mExTM(KombiNr, 0).q1 = CombinationValueList("M").Combinations(KombiNr)(FemCombinationValues.ValueType.Min)
                mExTMx(KombiNr, 0).q1 = CombinationValueList("Mx").Combinations(KombiNr)(FemCombinationValues.ValueType.Min)
                mExTMy(KombiNr, 0).q1 = CombinationValueList("My").Combinations(KombiNr)(FemCombinationValues.ValueType.Min)
            End If

            ' Min takes the smaller end ordinate of the minimum trapezoid. Max below takes the
            ' larger end ordinate of the maximum trapezoid. From the second combination on they
            ' widen the extremes of the combinations before, so all combinations count.
            Dim before() As MinMax = {mExT_q_Vz, mExT_q_M, mExT_q_Mx, mExT_q_My}
            If mExTVz(KombiNr, 0).q1 < mExTVz(KombiNr, 0).q2 Then
                mExT_q_Vz.Min = mExTVz(KombiNr, 0).q1
            Else
                mExT_q_Vz.Min = mExTVz(KombiNr, 0).q2
            End If

            If mExTVz(KombiNr, 1).q1 > mExTVz(KombiNr, 1).q2 Then
                mExT_q_Vz.Max = mExTVz(KombiNr, 1).q1
            Else
                mExT_q_Vz.Max = mExTVz(KombiNr, 1).q2
            End If

            If mExTM(KombiNr, 0).q1 < mExTM(KombiNr, 0).q2 Then
                mExT_q_M.Min = mExTM(KombiNr, 0).q1
            Else
                mExT_q_M.Min = mExTM(KombiNr, 0).q2
            End If

            If mExTM(KombiNr, 1).q1 > mExTM(KombiNr, 1).q2 Then
                mExT_q_M.Max = mExTM(KombiNr, 1).q1
            Else
                mExT_q_M.Max = mExTM(KombiNr, 1).q2
            End If

            If mExTMx(KombiNr, 0).q1 < mExTMx(KombiNr, 0).q2 Then
                mExT_q_Mx.Min = mExTMx(KombiNr, 0).q1
            Else
                mExT_q_Mx.Min = mExTMx(KombiNr, 0).q2
            End If

            If mExTMx(KombiNr, 1).q1 > mExTMx(KombiNr, 1).q2 Then
                mExT_q_Mx.Max = mExTMx(KombiNr, 1).q1
            Else
                mExT_q_Mx.Max = mExTMx(KombiNr, 1).q2
            End If

            If mExTMy(KombiNr, 0).q1 < mExTMy(KombiNr, 0).q2 Then
                mExT_q_My.Min = mExTMy(KombiNr, 0).q1
            Else
                mExT_q_My.Min = mExTMy(KombiNr, 0).q2
            End If

            If mExTMy(KombiNr, 1).q1 > mExTMy(KombiNr, 1).q2 Then
                mExT_q_My.Max = mExTMy(KombiNr, 1).q1
            Else
                mExT_q_My.Max = mExTMy(KombiNr, 1).q2
            End If

            ' Example: a first combination with a Vz range of -2 to 4 followed by a second with -5
            ' to 3 leaves -5 to 4.
            If KombiNr > 0 Then
                mExT_q_Vz.Min = System.Math.Min(mExT_q_Vz.Min, before(0).Min)
                mExT_q_Vz.Max = System.Math.Max(mExT_q_Vz.Max, before(0).Max)
                mExT_q_M.Min = System.Math.Min(mExT_q_M.Min, before(1).Min)
                mExT_q_M.Max = System.Math.Max(mExT_q_M.Max, before(1).Max)
                mExT_q_Mx.Min = System.Math.Min(mExT_q_Mx.Min, before(2).Min)
                mExT_q_Mx.Max = System.Math.Max(mExT_q_Mx.Max, before(2).Max)
                mExT_q_My.Min = System.Math.Min(mExT_q_My.Min, before(3).Min)
                mExT_q_My.Max = System.Math.Max(mExT_q_My.Max, before(3).Max)
            End If

        Next KombiNr

    End Sub

    ''' <summary>
    ''' Orders two ordinates; example (6, -3) gives Min -3 and Max 6.
    ''' </summary>
    Private Sub Get_MinMax_TR(ByVal Wert1 As Double, ByVal Wert2 As Double, ByRef MinWert As Double, ByRef MaxWert As Double)
        MinWert = Wert1
        MaxWert = Wert1
        If Wert2 > MaxWert Then MaxWert = Wert2
        If Wert2 < MinWert Then MinWert = Wert2
    End Sub

    ''' <summary>
    ''' Adds every positive maximum of the Vz envelope notes, over all nodes, and skips the others.
    ''' Example: maxima 3, -1, 2 give 5. Within this class only the point-bearing branch of
    ''' Get_Determinant_InternalForce calls it.
    ''' </summary>
    Sub Cal_SumExVz_pos()
        Dim Index As Integer
        Dim FemNVs As FemNoteValues

        mSumVz_pos = 0
        FemNVs = mCombinationValueList("Vz").Ex
        For Index = 0 To FemNVs.Count - 1
            If FemNVs.Note(Index).Max > 0 Then
                mSumVz_pos += FemNVs.Note(Index).Max
            End If
        Next Index
    End Sub

    ''' <summary>
    ''' Counterpart that adds every negative minimum, so the result is 0 or negative. Example:
    ''' minima -4, 1, -2 give -6.
    ''' </summary>
    Sub Cal_SumExVz_neg()
        Dim Index As Integer
        Dim FemNVs As FemNoteValues
        mSumVz_neg = 0
        FemNVs = mCombinationValueList("Vz").Ex

        For Index = 0 To FemNVs.Count - 1
            If FemNVs.Note(Index).Min < 0 Then
                mSumVz_neg += FemNVs.Note(Index).Min
            End If
        Next Index
    End Sub

    ''' <summary>
    ''' Same positive sum, on the M envelope, into mSumM_pos.
    ''' </summary>
    Private Sub Cal_SumExM_pos()
        Dim Index As Integer
        Dim FemNVs As FemNoteValues
        mSumM_pos = 0
        FemNVs = mCombinationValueList("M").Ex
        For Index = 0 To FemNVs.Count - 1
            If FemNVs.Note(Index).Max > 0 Then
                mSumM_pos += FemNVs.Note(Index).Max
            End If
        Next


    End Sub

    ''' <summary>
    ''' Same negative sum, on the M envelope, into mSumM_neg.
    ''' </summary>
    Private Sub Cal_SumExM_neg()
        Dim Index As Integer
        Dim FemNVs As FemNoteValues
        mSumM_neg = 0
        FemNVs = mCombinationValueList("M").Ex

        For Index = 0 To FemNVs.Count - 1
            If FemNVs.Note(Index).Min < 0 Then
                mSumM_neg += FemNVs.Note(Index).Min
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sizes every per-load-case array to FEM.maxLF and every nodal array to Count, discarding any
    ''' stored values. It therefore has to follow the last Add and precede SetSupportReaction.
    ''' </summary>
    Sub SetMemory()
        Dim Index As Integer
        Index = Me.Count


        ReDim mVz(FEM.maxLF, Index)                               'Aufnehmbare Zugkräfte für die verschiedenen Lastfälle 
        ReDim mMX(FEM.maxLF, Index)                               'Aufnehmbare Drehmomment um die X-Achse 
        ReDim mMY(FEM.maxLF, Index)                               'Aufnehmbare Drehmomment um die Y-Achse 
        ReDim mM(FEM.maxLF, Index)                               'Resultierendes Drehmoment
        ReDim mVz_m(FEM.maxLF, Index)                            'Druckkräfte, Kräfte pro laufenden Meter
        ReDim mMX_m(FEM.maxLF, Index)                            'Drehmoment um die X-Achse, pro laufenden Meter
        ReDim mMY_m(FEM.maxLF, Index)                            'Drehmoment um die Yü-Achse, pro laufenden Meter
        ReDim mM_m(FEM.maxLF, Index)                             'Resultierendes Drehmoment pro lfm

        ReDim mVzLF(FEM.maxLF)
        ReDim mVzLF_m(FEM.maxLF)
        ReDim mMLF(FEM.maxLF)
        ReDim mMLF_m(FEM.maxLF)
        ReDim mMxLF(FEM.maxLF)
        ReDim mMxLF_m(FEM.maxLF)
        ReDim mMyLF(FEM.maxLF)
        ReDim mMyLF_m(FEM.maxLF)

        ReDim mTVz(FEM.maxLF)
        ReDim mTM(FEM.maxLF)
        ReDim mTMx(FEM.maxLF)
        ReDim mTMy(FEM.maxLF)

        ReDim mT_q_VzLF(FEM.maxLF)
        ReDim mT_q_MLF(FEM.maxLF)
        ReDim mT_q_MxLF(FEM.maxLF)
        ReDim mT_q_MyLF(FEM.maxLF)

        ' Reads the rule count from the shared list, so the rules must exist before this runs. The
        ' upper bound kombiCount gives one more row than there are rules.
        Dim kombiCount As Integer = FemBearingList.GetInstance.CombinationRules.Count
        ReDim mExTVz(kombiCount, 1)
        ReDim mExTM(kombiCount, 1)
        ReDim mExTMx(kombiCount, 1)
        ReDim mExTMy(kombiCount, 1)
    End Sub

    ''' <summary>
    ''' Wraps each nodal array in a FemCombinationValues, registers it under a fixed key, and then
    ''' computes the combination trapezoids. The arrays, including the per-metre ones, must already
    ''' hold their final values. Dictionary.Add throws ArgumentException on an existing key, so
    ''' clear must run before a second call.
    ''' </summary>
    Sub SetExtremeValues()
        mCombinationValueList.Add("Vz", New FemCombinationValues(mVz))
        mCombinationValueList.Add("Mx", New FemCombinationValues(mMX))
        mCombinationValueList.Add("My", New FemCombinationValues(mMY))
        mCombinationValueList.Add("M", New FemCombinationValues(mM))

        mCombinationValueList.Add("Vz_m", New FemCombinationValues(mVz_m))
        mCombinationValueList.Add("Mx_m", New FemCombinationValues(mMX_m))
        mCombinationValueList.Add("My_m", New FemCombinationValues(mMY_m))
        mCombinationValueList.Add("M_m", New FemCombinationValues(mM_m))

        ' Relies on the Vz, M, Mx and My entries added just above.
        Me.Set_ExTrapez()
    End Sub

    ''' <summary>
    ''' Builds a rectangle 1.5 wide around the line from the first to the last node: along the line
    ''' it runs from 0.01 to length - 0.02, and across it from -0.75 to 0.75. The corners are first
    ''' laid out as if the line ran along +X, then moved to the first node and turned about it by
    ''' the computed angle. Example: a length of 5 gives X from 0.01 to 4.98 before moving.
    ''' </summary>
    Sub Create_CornerPointsInfluence()
        Dim iIndex As Integer
        Dim LastIndex As Integer
        Dim Laenge As Double
        Dim Quererder_Neigung As Double

        For iIndex = 0 To 3
            mConerPointInfluence(iIndex) = New PointF
        Next iIndex

        LastIndex = UBound(mKnoten)
        Laenge = System.Math.Sqrt((FEM.Knoten(mKnoten(LastIndex)).X - FEM.Knoten(mKnoten(1)).X) ^ 2 + (FEM.Knoten(mKnoten(LastIndex)).Y - FEM.Knoten(mKnoten(1)).Y) ^ 2)
        Quererder_Neigung = System.Math.Atan2(FEM.Knoten(mKnoten(LastIndex)).X - FEM.Knoten(mKnoten(1)).X, FEM.Knoten(mKnoten(LastIndex)).Y - FEM.Knoten(mKnoten(1)).Y)

        mConerPointInfluence(0).X = 0.01
        mConerPointInfluence(0).Y = -0.75

        mConerPointInfluence(1).X = CSng(Laenge - 0.02)
        mConerPointInfluence(1).Y = CSng(-0.75D)

        mConerPointInfluence(2).X = CSng(Laenge - 0.02)
        mConerPointInfluence(2).Y = CSng(0.75D)

        mConerPointInfluence(3).X = CSng(0.01D)
        mConerPointInfluence(3).Y = CSng(0.75D)

        For iIndex = 0 To 3
            mConerPointInfluence(iIndex).X += FEM.Knoten(mKnoten(1)).X
            mConerPointInfluence(iIndex).Y += FEM.Knoten(mKnoten(1)).Y
        Next iIndex
        Dim p As PointF
        p = New PointF

        ' Angles with magnitude 0.001 or less skip the turn and keep the axis-aligned corners.
        If System.Math.Abs(Quererder_Neigung) > 0.001 Then
            p.X = CSng(FEM.Knoten(mKnoten(1)).X)
            p.Y = CSng(FEM.Knoten(mKnoten(1)).Y)
            For iIndex = 0 To 3
                DrivePoint(mConerPointInfluence(iIndex), p, Quererder_Neigung)
            Next iIndex
        End If

    End Sub

    ''' <summary>
    ''' Tests each of this rectangle's two end edges (corners 0-3 and 1-2) against each of the other
    ''' bearing's end edges, four tests in all. On any hit this bearing records You_Index and the
    ''' other records Me_Index through Cut_FromBearing; without a hit nothing changes.
    ''' Create_CornerPointsInfluence must have run for both bearings.
    ''' </summary>
    Sub Get_CutBearing(ByVal Lager As FemBearing, ByVal Me_Index As Integer, ByVal You_Index As Integer)
        If IsSchnitt2Geraden(mConerPointInfluence(0).X, mConerPointInfluence(0).Y, mConerPointInfluence(3).X, mConerPointInfluence(3).Y, Lager(0).X, Lager(0).Y, Lager(3).X, Lager(3).Y) _
        Or IsSchnitt2Geraden(mConerPointInfluence(0).X, mConerPointInfluence(0).Y, mConerPointInfluence(3).X, mConerPointInfluence(3).Y, Lager(1).X, Lager(1).Y, Lager(2).X, Lager(2).Y) _
        Or IsSchnitt2Geraden(mConerPointInfluence(1).X, mConerPointInfluence(1).Y, mConerPointInfluence(2).X, mConerPointInfluence(2).Y, Lager(0).X, Lager(0).Y, Lager(3).X, Lager(3).Y) _
        Or IsSchnitt2Geraden(mConerPointInfluence(1).X, mConerPointInfluence(1).Y, mConerPointInfluence(2).X, mConerPointInfluence(2).Y, Lager(1).X, Lager(1).Y, Lager(2).X, Lager(2).Y) Then
            mCut_Bearing = You_Index
            Lager.Cut_FromBearing = Me_Index
        End If
    End Sub

    ''' <summary>
    ''' Rotates Punkt in place about BasisPunkt, multiplying Winkel by PI/180, so Winkel is read as
    ''' degrees. Kopie_X keeps the old X because the Y formula needs it after X is overwritten.
    ''' Example: (1, 0) about (0, 0) by 90 gives about (0, 1).
    ''' </summary>
    Sub DrivePoint(ByRef Punkt As PointF, ByRef BasisPunkt As PointF, ByVal Winkel As Double)
        Dim Kopie_X As Double
        Winkel = Winkel * System.Math.PI / 180
        Kopie_X = Punkt.X

        Punkt.X = CSng(BasisPunkt.X + (Punkt.X - BasisPunkt.X) * System.Math.Cos(Winkel) - (Punkt.Y - BasisPunkt.Y) * System.Math.Sin(Winkel))
        Punkt.Y = CSng(BasisPunkt.Y + (Kopie_X - BasisPunkt.X) * System.Math.Sin(Winkel) + (Punkt.Y - BasisPunkt.Y) * System.Math.Cos(Winkel))
    End Sub

    Private Function Interpolation(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x As Double) As Double
        If x2 - x1 > 0 Then
            Interpolation = (y2 - y1) * (x - x1) / (x2 - x1) + y1
        Else
            Interpolation = 0
        End If
    End Function

    ''' <summary>
    ''' Tests whether two segments, each given by its two end points, cross. Both lines are put in
    ''' the form y = m·x + b; a vertical segment is handled by evaluating the other line at its X.
    ''' The crossing point must then lie within the X and Y ranges of both segments, ends included.
    ''' </summary>
    Private Function IsSchnitt2Geraden(ByVal X11 As Double, ByVal Y11 As Double, ByVal X12 As Double, ByVal Y12 As Double, ByVal X21 As Double, ByVal Y21 As Double, ByVal X22 As Double, ByVal Y22 As Double) As Boolean
        Dim Steigung_1 As Double
        Dim SchnittPunkt_Y1 As Double
        Dim Steigung_2 As Double
        Dim SchnittPunkt_Y2 As Double
        Dim X_Cut As Double
        Dim Y_Cut As Double


        SchnittPunkt_Y1 = 0
        SchnittPunkt_Y2 = 0
        Steigung_1 = 0
        Steigung_2 = 0

        ' Two vertical segments or two horizontal segments are never reported as crossing.
        If X12 - X11 = 0 And X22 - X21 = 0 Or Y12 - Y11 = 0 And Y22 - Y21 = 0 Then
            IsSchnitt2Geraden = False
            Exit Function
        End If

        If X12 - X11 <> 0 Then
            Steigung_1 = (Y12 - Y11) / (X12 - X11)
        End If

        If X22 - X21 <> 0 Then
            Steigung_2 = (Y22 - Y21) / (X22 - X21)
        End If

        ' Intercepts b = y - m·x; for a vertical segment m stays 0 and its intercept goes unused.
        SchnittPunkt_Y1 = -X11 * Steigung_1 + Y11
        SchnittPunkt_Y2 = -X21 * Steigung_2 + Y21

        If X12 - X11 <> 0 And X22 - X21 <> 0 Then
            If System.Math.Abs(Steigung_2) - System.Math.Abs(Steigung_1) <> 0 Then
                ' Intersection of y = m1·x + b1 and y = m2·x + b2. Example: y = x and y = 2x - 1
                ' meet at (1, 1).
                X_Cut = (SchnittPunkt_Y1 - SchnittPunkt_Y2) / (Steigung_2 - Steigung_1)
                Y_Cut = (SchnittPunkt_Y1 * Steigung_2 - SchnittPunkt_Y2 * Steigung_1) / (Steigung_2 - Steigung_1)
            Else
                ' Gerade verlaufen parallel zu einander
                IsSchnitt2Geraden = False
                Exit Function
            End If
        ElseIf X12 - X11 = 0 Then
            X_Cut = X11
            Y_Cut = X_Cut * Steigung_2 + SchnittPunkt_Y2
        ElseIf X22 - X21 = 0 Then
            X_Cut = X21
            Y_Cut = X_Cut * Steigung_1 + SchnittPunkt_Y1
        End If

        ' Each range is checked in both directions, so a segment's end points may be given in
        ' either order.
        If (X_Cut >= X11 And X_Cut <= X12 Or X_Cut >= X12 And X_Cut <= X11) _
        And (X_Cut >= X21 And X_Cut <= X22 Or X_Cut >= X22 And X_Cut <= X21) _
        And (Y_Cut >= Y11 And Y_Cut <= Y12 Or Y_Cut >= Y12 And Y_Cut <= Y11) _
        And (Y_Cut >= Y21 And Y_Cut <= Y22 Or Y_Cut >= Y22 And Y_Cut <= Y21) Then
            IsSchnitt2Geraden = True
        Else
            IsSchnitt2Geraden = False
        End If

    End Function
#End Region

End Class
