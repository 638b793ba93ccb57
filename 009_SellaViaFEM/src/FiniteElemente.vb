' Computes a plate model of rectangular four-node elements on elastic supports. Nodes and elements
' are registered through SetKotenCount/SetKnoten and SetElementCount/SetElement, materials through
' SetNewMaterial, loads through FemLoadList and supports through the shared FemBearingList.
' Calculation turns clamped bearing directions into spring degrees of freedom (NS, Cfe) and a band
' width. GL_Loeser then assembles a banded stiffness matrix with three degrees of freedom per
' node, builds the load vector q per load case via Lasten and the Set*Load methods, and solves it
' by banded Gaussian elimination. Per load case it writes spring reactions to each bearing, stores
' each node's first degree of freedom in m_fz and records action against reaction, from which
' extremes and the stability and no-load flags follow. Clear resets everything before a new model
' is built on the instance from GetInstance.
Imports System.ComponentModel

''' <summary>
''' Model arrays are addressed from index 1: node, element and material numbers start at 1, and the
''' degree-of-freedom vectors q and r use indices 1 to N3, so slot 0 is not used as a real entry.
''' </summary>
Public Class FiniteElemente

    ''' <summary>
    ''' Raised through Info with progress texts while Calculation and GL_Loeser run, so a caller can
    ''' show the current stage.
    ''' </summary>
    Public Event ProgressInfo As ProgressInfoEventHandler

    ''' <summary>
    ''' Keeps the list last passed to SetPolygonLoads; the solver itself reads polygon loads only
    ''' from FemLoadList.
    ''' </summary>
    Dim _polygonLoads As List(Of PolygonFemLoad)
    ''' <summary>
    ''' Default for Cvz, the per-length spring stiffness put on the first degree of freedom (3n-2)
    ''' of a clamped bearing node; Calculation multiplies it by the node's tributary length from
    ''' Get_lef.
    ''' </summary>
    Public Const Default_Cvz As Double = 250000.0
    ''' <summary>
    ''' Default for Cm, the per-length spring stiffness used for the second and third degrees of
    ''' freedom (3n-1, 3n) of a clamped bearing node.
    ''' </summary>
    Public Const Default_Cm As Double = 10000.0
    Public Const Default_Cstarr As Double = 1.0E+10

    ''' <summary>
    ''' Exchanges two values in place; SetLineLoad uses it to put a segment's end nodes into a fixed
    ''' order before moments with opposite signs are applied.
    ''' </summary>
    Private Sub Swap(Of T)(ByRef AWert As T, ByRef BWert As T)
        Dim x = AWert : AWert = BWert : BWert = x
    End Sub

    ''' <summary>
    ''' Lazily created single instance returned by GetInstance; locMutex guards only its creation.
    ''' </summary>
    Private Shared locFiniteElemente As FiniteElemente
    Private Shared locMutex As New Threading.Mutex()

    ''' <summary>
    ''' Shared bearing list: Calculation reads each bearing's node numbers and clamp types from it,
    ''' GL_Loeser writes support reactions back into it, and Clear empties it.
    ''' </summary>
    Private BearingList As FemBearingList = FemBearingList.GetInstance()

    ''' <summary>
    ''' Appends each polygon load to FemLoadList, where Lasten picks it up by load case; a second
    ''' call appends its list as well, so passing the same loads twice adds them twice.
    ''' </summary>
    Public Sub SetPolygonLoads(polygonLoads As List(Of PolygonFemLoad))
        _polygonLoads = polygonLoads

        For Each pl In _polygonLoads
            Me.FemLoadList.Add(pl)
        Next
    End Sub

    ''' <summary>
    ''' Turns one polygon pressure into nodal loads: it first marks in p which elements the polygon
    ''' loads, then spreads p over the four corners of every element into q with the same
    ''' coefficients as SetAreaLoad.
    ''' </summary>
    Private Sub SetPolygonLoad(polygonLoad As PolygonFemLoad)
        Dim r As Integer = 0
        Dim in_, jn, kn, ln As Integer
        Dim x, y, Beiwert(0 To 12), l, b, VL As Double
        ' p is rebuilt and zeroed on every call, so it holds only this load's pressure; several
        ' loads add up in q, not in p.
        ReDim p(0 To Me.nE)
        For l = 1 To Me.nE
            p(l) = 0
        Next


        'Teilflächen
        For i As Integer = 1 To Me.nE

            Dim pElementPoints As New List(Of System.Drawing.PointF)
            in_ = Me.Element(i).in_
            jn = Me.Element(i).jn
            kn = Me.Element(i).kn
            ln = Me.Element(i).ln
            pElementPoints.Add(New Drawing.PointF(Me.Knoten(in_).X, Me.Knoten(in_).Y))
            pElementPoints.Add(New Drawing.PointF(Me.Knoten(jn).X, Me.Knoten(jn).Y))
            pElementPoints.Add(New Drawing.PointF(Me.Knoten(kn).X, Me.Knoten(kn).Y))
            pElementPoints.Add(New Drawing.PointF(Me.Knoten(ln).X, Me.Knoten(ln).Y))

            ' True when the load polygon and the element outline, taken in the node order in_, jn,
            ' kn, ln, overlap.
            Dim polyPolygonInterpenetration As Boolean = IIf(SellaVia.Math.Geo.PolygonInterpenetration(polygonLoad.Points, pElementPoints), True, False)
            ' True only when all four element corners lie inside the load polygon.
            Dim inwardPolygonAreLoadedPolygon As Boolean = PolygonInPolygon(polygonLoad.Points, pElementPoints)

            If i = 0 Then
                Continue For
            End If

            If polyPolygonInterpenetration Or inwardPolygonAreLoadedPolygon Then
                ' With TouchElementsWidthLoads set, any overlapping or enclosed element gets the
                ' full pressure PF; otherwise only fully enclosed elements do, so elements cut by
                ' the polygon border stay unloaded.
                If polygonLoad.TouchElementsWidthLoads = True Then
                    p(i) += polygonLoad.PF
                    r += 1
                Else
                    If inwardPolygonAreLoadedPolygon Then
                        p(i) += polygonLoad.PF
                        r += 1
                    End If
                End If
            End If
        Next

        ' Each element is treated as an x by y rectangle from its in_-jn and in_-ln edges; each
        ' corner gets a quarter of p·x·y on its first degree of freedom and ±x/24 or ±y/24 of it
        ' on the other two, and elements with p = 0 add nothing.
        For i = 1 To Me.nE
            in_ = Me.Element(i).in_
            jn = Me.Element(i).jn
            kn = Me.Element(i).kn
            ln = Me.Element(i).ln
            x = Me.Knoten(jn).X - Me.Knoten(in_).X
            y = Me.Knoten(ln).Y - Me.Knoten(in_).Y
            Beiwert(1) = 1.0 / 4.0
            Beiwert(2) = x / 24.0
            Beiwert(3) = -y / 24.0
            Beiwert(4) = 1.0 / 4.0
            Beiwert(5) = -x / 24.0
            Beiwert(6) = -y / 24.0
            Beiwert(7) = 1.0 / 4.0
            Beiwert(8) = -x / 24.0
            Beiwert(9) = y / 24.0
            Beiwert(10) = 1.0 / 4.0
            Beiwert(11) = x / 24.0
            Beiwert(12) = y / 24.0
            VL = p(i) * x * y

            For l = 1 To 12
                Beiwert(l) = Beiwert(l) * VL
            Next l
            ' Node n owns degrees of freedom 3n-2, 3n-1 and 3n, so base 3n-3 plus j = 1..3
            ' addresses them in the order of the twelve coefficients.
            Dim nK = 3 * in_ - 3
            Dim mK = 3 * jn - 3
            Dim lLast = 3 * kn - 3
            Dim jK = 3 * ln - 3
            For l = 1 To 4
                If l = 1 Then
                    b = nK
                ElseIf l = 2 Then
                    b = mK
                ElseIf l = 3 Then
                    b = lLast
                ElseIf l = 4 Then
                    b = jK
                End If
                For j = 1 To 3
                    b = b + 1
                    Dim k = (l - 1) * 3 + j
                    q(b) = q(b) + Beiwert(k)
                Next j
            Next l
        Next i

        ' Records the pressure for AbsMaxLoadValue even when no element was hit.
        CheckAbsMaxLoadValue(polygonLoad.PF)
    End Sub

    ''' <summary>
    ''' Returns True when every point of femPolygon lies inside loadPolygon and False at the first
    ''' point outside; an empty femPolygon yields True.
    ''' </summary>
    Private Function PolygonInPolygon(loadPolygon As List(Of System.Drawing.PointF), femPolygon As List(Of System.Drawing.PointF)) As Boolean
        For Each punkt As System.Drawing.PointF In femPolygon
            If Not SellaVia.Math.Geo.PunktInnerhalbPolygon(loadPolygon, punkt) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Private, so instances come only from GetInstance.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Creates the shared instance on first call under locMutex so concurrent first calls do not
    ''' create two; Finally releases the mutex even if construction throws. Calls on the returned
    ''' object are not serialized by this mutex.
    ''' </summary>
    Public Shared Function GetInstance() As FiniteElemente
        locMutex.WaitOne()
        Try
            If locFiniteElemente Is Nothing Then
                locFiniteElemente = New FiniteElemente()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try

        Return locFiniteElemente
    End Function

    ''' <summary>
    ''' Resets the model for new input: flags, counters, load and result lists, bearings, and the
    ''' node, element, support, solver and em/nue/pt arrays. Nodes, elements, materials and loads
    ''' must be added again before the next Calculation.
    ''' </summary>
    Public Sub Clear()
        m_IsSystemUnstable = False
        m_HasNoLoadsResulting = False
        m_maxLF = 0
        BearingList.Clear()
        m_FemLoadList.Clear()
        m_StateOfEquilibrium.Clear()
        ' m_Combifz exists only after Set_fz_Extremwerte has run, so it is checked before
        ' clearing.
        If m_Combifz IsNot Nothing Then
            m_Combifz.Combinations.Clear()
        End If
        m_ConditionOfEquilibrium.Clear()
        Array.Resize(m_Knoten, 0)
        Array.Resize(m_Element, 0)
        Array.Resize(em, 0)
        Array.Resize(nue, 0)
        Array.Resize(pt, 0)
        Array.Resize(NS, 0)
        Array.Resize(Cfe, 0)
        Array.Resize(q, 0)
        Array.Resize(p, 0)
        Array.Resize(r, 0)
        ' The matrices are reallocated small rather than to zero length; GL_Loeser redimensions
        ' them to N3 by NW before use.
        ReDim a(1, 1)
        ReDim A_1(0, 0)
        ReDim m_fz(0, 0)
        nK = 0
        nE = 0
        nEy = 0
        nEx = 0
        nKy = 0
        nKy1 = 0
        nKy2 = 0
        nKx = 0
        nKx1 = 0
        nKx2 = 0
        NF = 0
        nt = 0
        NI = 0
        nb = 0
        m_AbsMaxLoadValue = 0
    End Sub

    ''' <summary>
    ''' Adds a material with the default modulus 30000000.
    ''' </summary>
    Public Sub SetNewMaterial(d0 As Double)
        SetNewMaterial(d0, 30000000)
    End Sub

    ''' <summary>
    ''' Appends a material under the next number nt; the arrays grow to nt + 1 so index nt is valid
    ''' and numbering starts at 1, the value ElementType.ty must hold. Poisson's ratio is fixed at
    ''' 0.2 and kb at 0, and the thickness is d0 / 100, e.g. d0 = 25 gives 0.25.
    ''' </summary>
    Public Sub SetNewMaterial(d0 As Double, EModul As Double)
        nt += 1
        Array.Resize(em, nt + 1)
        Array.Resize(nue, nt + 1)
        Array.Resize(pt, nt + 1)
        Array.Resize(kb, nt + 1)
        em(nt) = EModul    'E-Modul
        nue(nt) = 0.2        'Querkontraktionszahl
        pt(nt) = d0 / 100.0      'Dickenfaktor
        kb(nt) = 0

    End Sub

    ''' <summary>
    ''' Returns the tributary length of node n along bearing Lager: half the distance to the next
    ''' node for the first node, half to the previous one for the last, and both halves for inner
    ''' nodes; a single-node bearing gets 1.0. Example: nodes at x = 0, 1 and 3 give 0.5, 0.5 + 1.0
    ''' = 1.5 and 1.0, which sum to the total length 3.
    ''' </summary>
    Private Function Get_lef(ByRef Lager As FemBearing, n As Integer) As Double
        If Lager.Count > 1 Then
            With Lager
                Select Case n
                    Case 1
                        Get_lef = 1 / 2 * System.Math.Sqrt((Knoten(.KnotenNr(n + 1)).X - Knoten(.KnotenNr(n)).X) ^ 2 + _
                        (Knoten(.KnotenNr(n + 1)).Y - Knoten(.KnotenNr(n)).Y) ^ 2)
                    Case .Count
                        Get_lef = 1 / 2 * System.Math.Sqrt((Knoten(.KnotenNr(n)).X - Knoten(.KnotenNr(n - 1)).X) ^ 2 + _
                        (Knoten(.KnotenNr(n)).Y - Knoten(.KnotenNr(n - 1)).Y) ^ 2)
                    Case Else
                        Get_lef = 1 / 2 * System.Math.Sqrt((Knoten(.KnotenNr(n)).X - Knoten(.KnotenNr(n - 1)).X) ^ 2 + _
                        (Knoten(.KnotenNr(n)).Y - Knoten(.KnotenNr(n - 1)).Y) ^ 2) + 1 / 2 * System.Math.Sqrt((Knoten(.KnotenNr(n + 1)).X - Knoten(.KnotenNr(n)).X) ^ 2 + _
                        (Knoten(.KnotenNr(n + 1)).Y - Knoten(.KnotenNr(n)).Y) ^ 2)
                End Select
            End With
        Else
            Get_lef = 1.0
        End If

    End Function


    ''' <summary>
    ''' Returns the first node number from 1 upward whose distance to (x, y) is at most tolerance,
    ''' or -1 if none is that close; node 0 is never returned.
    ''' </summary>
    Public Function GetNoteNrOnXY(x As Double, y As Double, tolerance As Double) As Integer
        For anz As Integer = 1 To m_Knoten.GetUpperBound(0)
            Dim dist As Double = System.Math.Sqrt((m_Knoten(anz).X - x) ^ 2 + (m_Knoten(anz).Y - y) ^ 2)

            If dist <= tolerance Then
                Return anz
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Links bearings that meet at a node: if bearing A ends on the node where bearing B starts, B
    ''' becomes A's PostLager; if A starts where B ends, B becomes A's PreLager. Calculation uses
    ''' these links to merge springs at shared corner nodes.
    ''' </summary>
    Private Sub SetPreAndPostBearings()
        Dim countBearings As Integer = BearingList.Bearing.Count - 1

        For bear As Integer = 0 To countBearings
            Dim bearCount As Integer = BearingList.Bearing.Count - 1

            For bear2 As Integer = 0 To bearCount
                If bear = bear2 Then
                    Continue For
                End If

                ' When several bearings match, the last index in the list wins; because of the
                ' ElseIf, a pair matching both ways only sets PostLager.
                If BearingList.Bearing(bear).KnotenNr(BearingList.Bearing(bear).Count) = BearingList.Bearing(bear2).KnotenNr(1) Then
                    BearingList.Bearing(bear).PostLager = bear2
                ElseIf BearingList.Bearing(bear).KnotenNr(1) = BearingList.Bearing(bear2).KnotenNr(BearingList.Bearing(bear2).Count) Then
                    BearingList.Bearing(bear).PreLager = bear2
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Keeps the largest absolute load component seen since Clear, across all load cases.
    ''' </summary>
    Private Sub CheckAbsMaxLoadValue(load As Double)
        m_AbsMaxLoadValue = System.Math.Max(m_AbsMaxLoadValue, System.Math.Abs(load))
    End Sub

    ''' <summary>
    ''' Sets m_maxLF to the highest LoadCase in FemLoadList; with an empty list or only case numbers
    ''' of 0 or below it stays 0, and GL_Loeser then solves no load case because its loop starts at
    ''' 1.
    ''' </summary>
    Public Sub SetMaxLoadCaseNumber()
        m_maxLF = 0

        For i As Integer = 0 To m_FemLoadList.Count - 1
            If m_FemLoadList(i).LoadCase > m_maxLF Then
                m_maxLF = m_FemLoadList(i).LoadCase
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepares supports and band width and runs the solver; nodes, elements, materials, bearings
    ''' and loads must be in place before the call, since every step reads them directly.
    ''' </summary>
    Public Sub Calculation()
        Dim sW As New System.Diagnostics.Stopwatch()

        sW.Start()

        ' Makes GL_Loeser treat supports as springs: Cfe is added to the diagonal of every
        ' supported degree of freedom and the spring force Cfe·q is taken as reaction.
        ElasticBearing = True

        'Set pre and post bearings
        SetPreAndPostBearings()
        SetMaxLoadCaseNumber()
        BearingList.SetMemory()

        'Anzahl der frei drehbaren Knotenpunkte
        Info("Berechnen der Freiheitsgrade...")
        ' NA is the next free slot in NS and Cfe, so after the loops NA - 1 spring entries exist.
        Dim NA As Integer = 1
        Dim Ny, NV As Integer
        Dim NEK As Integer = 0
        Dim NEr As Integer = 0
        Dim NM As Integer = 0
        Dim lef As Double
        For Lc As Integer = 0 To BearingList.Bearing.Count - 1
            For NaN As Integer = 1 To BearingList.Bearing(Lc).Count
                With BearingList.Bearing(Lc)
                    NM = 0
                    NEr = 0
                    NEK = 0
                    ' At the first or last node of a bearing linked to a neighbouring bearing, the
                    ' node may already have spring entries from that neighbour. These searches
                    ' find their slots in NS so the new spring is added there instead of creating
                    ' a second entry for the same degree of freedom; 0 means not found, and the
                    ' first bearing (Lc = 0) skips the search.
                    If Lc > 0 And (NaN = 1 Or NaN = BearingList.Bearing(Lc).Count) Then
                        If NaN = 1 And BearingList.Bearing(Lc).PreLager <> -1 Or NaN = BearingList.Bearing(Lc).Count And BearingList.Bearing(Lc).PostLager <> -1 Then
                            'Eckeinspannungen aus vorhergehendem oder folgendem Feldbereich prüfen und Richtung markieren
                            NV = 3 * .KnotenNr(NaN) - 2
                            For j As Integer = 1 To UBound(NS, 1)
                                If NS(j) = NV Then
                                    NM = j
                                    Exit For
                                End If
                            Next
                            NV = 3 * .KnotenNr(NaN) - 1
                            For j As Integer = 1 To UBound(NS, 1)
                                If NS(j) = NV Then
                                    NEr = j
                                    Exit For
                                End If
                            Next
                            NV = 3 * .KnotenNr(NaN)
                            For j As Integer = 1 To UBound(NS, 1)
                                If NS(j) = NV Then
                                    NEK = j
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    ' Spring stiffness per node scales with its share of the bearing length, so
                    ' nodes with longer adjacent segments get stiffer springs.
                    lef = Get_lef(BearingList.Bearing(Lc), NaN)

                    NV = 3 * .KnotenNr(NaN)

                    ' Each clamped direction adds or extends one spring: vf on DOF 3n-2 with Cvz,
                    ' yE on 3n-1 and xE on 3n with Cm. Example: Cvz = 250000 and lef = 1.5 give
                    ' Cfe = 375000.
                    If .vf = FemBearing.Type.Einspannung Then
                        If NM = 0 Then
                            ' NS and Cfe grow one slot at a time; Preserve keeps earlier entries
                            ' and slot 0 is never filled.
                            ReDim Preserve NS(0 To NA), Cfe(0 To NA)
                            NS(NA) = NV - 2
                            Cfe(NA) = Cvz * lef
                            NA += 1
                        Else
                            ' Corner node already supported by the neighbouring bearing: both
                            ' springs add up in the same slot.
                            Cfe(NM) = Cfe(NM) + Cvz * lef
                            NM = 0
                        End If
                    End If

                    If .yE = FemBearing.Type.Einspannung Then
                        If NEr = 0 Then
                            ReDim Preserve NS(0 To NA), Cfe(0 To NA)
                            NS(NA) = NV - 1
                            Cfe(NA) = Cm * lef
                            NA += 1
                        Else
                            Cfe(NEr) = Cfe(NEr) + Cm * lef
                            NEr = 0
                        End If
                    End If

                    If .xE = FemBearing.Type.Einspannung Then
                        If NEK = 0 Then
                            ReDim Preserve NS(0 To NA), Cfe(0 To NA)
                            NS(NA) = NV
                            Cfe(NA) = Cm * lef
                            NA += 1
                        Else
                            Cfe(NEK) = Cfe(NEK) + Cm * lef
                            NEK = 0
                        End If
                    End If
                End With
            Next

        Next
        ' NF is the number of spring entries, read by GL_Loeser's loops over NS and Cfe.
        NF = NA - 1

        'Anzahl der Nebendiagonalen ermitteln
        NW = 0
        ' Finds the largest difference between node numbers of any two corners of one element,
        ' since that bounds how far from the diagonal a stiffness entry can fall.
        For NEl As Integer = 1 To nE
            With Element(NEl)
                Ny = System.Math.Abs(.jn - .in_)
                If Ny > NW Then NW = Ny
                Ny = System.Math.Abs(.kn - .jn)
                If Ny > NW Then NW = Ny
                Ny = System.Math.Abs(.kn - .in_)
                If Ny > NW Then NW = Ny
                Ny = System.Math.Abs(.ln - .in_)
                If Ny > NW Then NW = Ny
                Ny = System.Math.Abs(.ln - .jn)
                If Ny > NW Then NW = Ny
                Ny = System.Math.Abs(.ln - .kn)
                If Ny > NW Then NW = Ny
            End With
        Next NEl

        N3 = 3 * nK
        ' Converts that node gap to a band width in degrees of freedom: row 3i-2 and column 3j are
        ' 3·gap + 2 apart, so the band needs (gap + 1)·3 columns. Example: a gap of 5 gives NW =
        ' 18; closer numbers for neighbouring nodes keep NW and the solving effort small.
        NW = (NW + 1) * 3

        ' GL_Loeser relies on NS, Cfe, NF, N3, NW and m_maxLF as set above.
        GL_Loeser()

        sW.Stop()
    End Sub

    ''' <summary>
    ''' Applies a line load PL with the extra terms mtx and mty along the node chain K1L, K1L +
    ''' NoteStep, ... up to K2L, adding equivalent nodal values to q for each segment of length l.
    ''' </summary>
    Private Sub SetLineLoad(lineLoad As LineFemLoad)
        Dim NA, NEnd As Integer
        Dim rot As Byte
        Dim l, b, Mm, MA, MEnd As Double
        With lineLoad
            ' With K2L less than K1L + NoteStep the loop body does not run and only the
            ' maximum-load tracking happens.
            For i As Integer = .K1L To .K2L - .NoteStep Step .NoteStep
                NA = i
                NEnd = i + .NoteStep
                ' A vertical segment (X equal within 0.001) is handled with rot = 0 and ordered so
                ' NA is the node with the larger Y.
                If System.Math.Abs(Me.Knoten(NA).X - Me.Knoten(NEnd).X) < 0.001 Then
                    l = System.Math.Abs(Me.Knoten(NEnd).Y - Me.Knoten(NA).Y)
                    rot = 0
                    If Me.Knoten(NEnd).Y > Me.Knoten(NA).Y Then
                        Swap(Of Integer)(NA, NEnd)
                    End If
                End If

                ' A horizontal segment (Y equal within 0.001) gets rot = 1 and is ordered so NA is
                ' the node with the larger X; rot picks which of the two moment DOFs receives the
                ' end moments.
                If System.Math.Abs(Me.Knoten(NA).Y - Me.Knoten(NEnd).Y) < 0.001 Then
                    l = System.Math.Abs(Me.Knoten(NEnd).X - Me.Knoten(NA).X)
                    rot = 1
                    If Me.Knoten(NEnd).X > Me.Knoten(NA).X Then
                        Swap(Of Integer)(NA, NEnd)
                    End If
                End If

                ' Half the segment's total load goes to DOF 3n-2 of each end node, and the
                ' fixed-end moment PL·l²/12 goes with opposite signs to the two ends, on DOF 3n
                ' for rot = 0 or, sign flipped, on DOF 3n-1 for rot = 1. Example: l = 2 and PL = 6
                ' give Mm = 6 and MA = 2.
                Mm = l * .PL / 2.0                 'oben (rot=0) bzw. links (rot=1)
                MA = l ^ 2 * .PL / 12.0
                If rot = 1 Then MA = -MA         'oben (rot=0) bzw. links (rot=1)
                ' The other moment DOF gets half of mty·l (rot = 0, on 3n-1) or half of mtx·l (rot
                ' = 1, on 3n) at each end node, with the same sign at both ends.
                Select Case rot
                    Case 0 'liegend
                        MEnd = 0
                        b = .mty * l / 2.0
                    Case 1 'stehend
                        MEnd = .mtx * l / 2.0
                        b = 0
                End Select
                q(NA * 3 - 2) = q(NA * 3 - 2) + Mm
                q(NEnd * 3 - 2) = q(NEnd * 3 - 2) + Mm
                q(NA * 3 - rot) = q(NA * 3 - rot) + MA
                q(NEnd * 3 - rot) = q(NEnd * 3 - rot) - MA
                q(NA * 3) = q(NA * 3) + MEnd
                q(NEnd * 3) = q(NEnd * 3) + MEnd
                q(NA * 3 - 1) = q(NA * 3 - 1) + b
                q(NEnd * 3 - 1) = q(NEnd * 3 - 1) + b
            Next i

            CheckAbsMaxLoadValue(lineLoad.PL)
            CheckAbsMaxLoadValue(lineLoad.mtx)
            CheckAbsMaxLoadValue(lineLoad.mty)
        End With
    End Sub

    ''' <summary>
    ''' Applies a line load of intensity q lying freely inside the mesh, along X at height yA from
    ''' xA to xE or along Y at position xA from yA to yE. On each hit element the load is split
    ''' between the two element edges parallel to it by distance, and each edge is loaded as a
    ''' clamped beam through Cal_MaMbVaVb.
    ''' </summary>
    Private Sub SetFreeLineLoad(freeLineLoad As FreeLineFemLoad)
        Dim NA, NEnd, rot As Integer
        Dim lk, px, py As Double
        Dim Tol As Double = 1.0E-06
        Dim Ma, Mb, Va, Vb As Double
        With freeLineLoad
            ' Direction is compared case-insensitively; any other value applies nothing but still
            ' counts q for AbsMaxLoadValue.
            Select Case UCase(.Direction)
                Case Is = "X"
                    Dim pFoundElements As New List(Of Tuple(Of Integer, Integer, Integer, Integer))
                    For i As Integer = 1 To Me.nE
                        Dim n1 As Integer = Me.Element(i).in_
                        Dim n2 As Integer = Me.Element(i).jn
                        Dim n3 As Integer = Me.Element(i).kn
                        Dim n4 As Integer = Me.Element(i).ln

                        ' An element is hit when yA lies in its Y range (tolerance 1e-6) and the
                        ' load span overlaps its X range: it covers the right corner, covers the
                        ' left corner, or lies fully between them.
                        If .yA >= Me.Knoten(n1).Y - Tol And _
                            .yA <= Me.Knoten(n4).Y + Tol And _
                            ((.xA <= Me.Knoten(n2).X And .xE >= Me.Knoten(n2).X) Or (.xA <= Me.Knoten(n1).X And .xE >= Me.Knoten(n1).X) Or (.xA >= Me.Knoten(n1).X And .xE <= Me.Knoten(n2).X)) Then

                            ' When yA lies exactly on the edge shared by two stacked elements,
                            ' both pass the test; this check skips an element whose bottom edge
                            ' equals a found element's top edge or vice versa, so the load is
                            ' applied once.
                            If pFoundElements.Any(Function(n) (n.Item1 = n4) And (n.Item2 = n3) Or (n.Item4 = n1) And (n.Item3 = n2)) = False Then
                                pFoundElements.Add(Tuple.Create(n1, n2, n3, n4))
                                'Belastung ueber ganze Laenge des Elements pruefen
                                Dim lElement As Double = Me.Knoten(n4).Y - Me.Knoten(n1).Y 'Kantenlänge
                                ' Linear split by distance: the bottom edge n1-n2 gets q·(Y4 -
                                ' yA)/l and the top edge n4-n3 gets q·(yA - Y1)/l, summing to q.
                                ' Example: edges at y = 0 and 2, yA = 0.5 and q = 10 give 7.5 and
                                ' 2.5.
                                lk = .q * (Me.Knoten(n4).Y - .yA) / lElement '= Kantenlast von uns nach oben
                                py = .q * (.yA - Me.Knoten(n1).Y) / lElement '= Kantenlast von oben nach uns

                                rot = 1
                                NA = n1
                                NEnd = n2
                                ' Edge forces go to DOF 3n-2 and edge moments to DOF 3n-1 of the
                                ' two edge nodes; the beam span is the element's X range and the
                                ' loaded part is xA to xE cut to it.
                                Cal_MaMbVaVb(lk, Me.Knoten(n1).X, Me.Knoten(n2).X, .xA, .xE, Ma, Mb, Va, Vb)
                                q(NA * 3 - 2) = q(NA * 3 - 2) + Va
                                q(NEnd * 3 - 2) = q(NEnd * 3 - 2) + Vb
                                q(NA * 3 - rot) = q(NA * 3 - rot) + Ma
                                q(NEnd * 3 - rot) = q(NEnd * 3 - rot) + Mb

                                rot = 1
                                NA = n4
                                NEnd = n3
                                Cal_MaMbVaVb(py, Me.Knoten(n1).X, Me.Knoten(n2).X, .xA, .xE, Ma, Mb, Va, Vb)
                                q(NA * 3 - 2) = q(NA * 3 - 2) + Va
                                q(NEnd * 3 - 2) = q(NEnd * 3 - 2) + Vb
                                q(NA * 3 - rot) = q(NA * 3 - rot) + Ma
                                q(NEnd * 3 - rot) = q(NEnd * 3 - rot) + Mb
                            End If
                        End If
                    Next i
                Case Is = "Y"
                    Dim pFoundElements As New List(Of Tuple(Of Integer, Integer, Integer, Integer))
                    For i As Integer = 1 To Me.nE
                        Dim n1 As Integer = Me.Element(i).in_
                        Dim n2 As Integer = Me.Element(i).jn
                        Dim n3 As Integer = Me.Element(i).kn
                        Dim n4 As Integer = Me.Element(i).ln

                        ' Same selection for a load along Y: xA must lie in the element's X range
                        ' and the span yA to yE must overlap its Y range.
                        If .xA >= Me.Knoten(n1).X - Tol And _
                            .xA <= Me.Knoten(n2).X + Tol And _
                            ((.yA <= Me.Knoten(n4).Y And .yE >= Me.Knoten(n4).Y) Or (.yA <= Me.Knoten(n1).Y And .yE >= Me.Knoten(n1).Y) Or (.yA >= Me.Knoten(n1).Y And .yE <= Me.Knoten(n4).Y)) Then

                            ' Skips an element whose left edge matches a found element's right
                            ' edge or vice versa, so a load on a shared vertical edge is applied
                            ' once.
                            If pFoundElements.Any(Function(n) (n.Item1 = n2) And (n.Item4 = n3) Or (n.Item2 = n1) And (n.Item3 = n4)) = False Then
                                pFoundElements.Add(Tuple.Create(n1, n2, n3, n4))
                                'Belastung ueber ganze Laenge des Elements pruefen
                                Dim lElement As Double = Me.Knoten(n2).X - Me.Knoten(n1).X 'Kantenlänge
                                ' The left edge n1-n4 gets q·(X2 - xA)/l and the right edge n2-n3
                                ' gets q·(xA - X1)/l.
                                lk = .q * (Me.Knoten(n2).X - .xA) / lElement            '= Kantenlast von uns nach oben
                                px = .q * (.xA - Me.Knoten(n1).X) / lElement            '= Kantenlast von oben nach uns

                                rot = 0
                                NA = n1
                                NEnd = n4
                                Cal_MaMbVaVb(lk, Me.Knoten(n1).Y, Me.Knoten(n4).Y, .yA, .yE, Ma, Mb, Va, Vb)
                                q(NA * 3 - 2) = q(NA * 3 - 2) + Va
                                q(NEnd * 3 - 2) = q(NEnd * 3 - 2) + Vb
                                ' For this direction the edge moments go to DOF 3n and are
                                ' subtracted.
                                q(NA * 3 - rot) = q(NA * 3 - rot) - Ma
                                q(NEnd * 3 - rot) = q(NEnd * 3 - rot) - Mb

                                rot = 0
                                NA = n2
                                NEnd = n3
                                Cal_MaMbVaVb(px, Me.Knoten(n1).Y, Me.Knoten(n4).Y, .yA, .yE, Ma, Mb, Va, Vb)
                                q(NA * 3 - 2) = q(NA * 3 - 2) + Va
                                q(NEnd * 3 - 2) = q(NEnd * 3 - 2) + Vb
                                q(NA * 3 - rot) = q(NA * 3 - rot) - Ma
                                q(NEnd * 3 - rot) = q(NEnd * 3 - rot) - Mb
                            End If
                        End If
                    Next i
            End Select

            CheckAbsMaxLoadValue(freeLineLoad.q)
        End With
    End Sub

    ''' <summary>
    ''' Applies a uniform pressure PF to elements K1F to K2F, or with TeilLast only to those whose
    ''' centre lies in the rectangle given by Punkt, then converts element pressures into nodal
    ''' loads in q.
    ''' </summary>
    Private Sub SetAreaLoad(areaLoad As AreaFemLoad)
        Dim NA, NElem, NV, NU, NOE, NBi, NN As Integer
        Dim a, b As Double
        Dim Beiwert(0 To 12) As Double
        ReDim p(0 To Me.nE)
        For NA = 1 To Me.nE
            p(NA) = 0
        Next NA

        'Teilflächen
        If Not areaLoad.TeilLast Then
            For i As Integer = areaLoad.K1F To areaLoad.K2F
                p(i) += areaLoad.PF
            Next i
        Else
            For i As Integer = areaLoad.K1F To areaLoad.K2F
                ' The centre comes from the in_-jn X midpoint and the jn-kn Y midpoint; an element
                ' counts as loaded when it lies within Punkt(0).X to Punkt(1).X and Punkt(1).Y to
                ' Punkt(2).Y, so a partly covered element gets all or none of PF.
                Dim mx As Double = (Me.Knoten(Me.Element(i).in_).X + Me.Knoten(Me.Element(i).jn).X) / 2.0
                Dim my As Double = (Me.Knoten(Me.Element(i).jn).Y + Me.Knoten(Me.Element(i).kn).Y) / 2.0

                If areaLoad.Punkt(0).X <= mx And mx <= areaLoad.Punkt(1).X And _
                    areaLoad.Punkt(1).Y <= my And my <= areaLoad.Punkt(2).Y Then
                    p(i) += areaLoad.PF
                End If
            Next
        End If

        CheckAbsMaxLoadValue(areaLoad.PF)

        ' Every element is processed; those with p = 0 add zeros.
        For NElem = 1 To Me.nE
            NA = Me.Element(NElem).in_
            NV = Me.Element(NElem).jn
            NU = Me.Element(NElem).kn
            NOE = Me.Element(NElem).ln

            a = Me.Knoten(NV).X - Me.Knoten(NA).X
            b = Me.Knoten(NOE).Y - Me.Knoten(NA).Y
            Beiwert(1) = 1.0 / 4.0
            Beiwert(2) = a / 24.0
            Beiwert(3) = -b / 24.0
            Beiwert(4) = 1.0 / 4.0
            Beiwert(5) = -a / 24.0
            Beiwert(6) = -b / 24.0
            Beiwert(7) = 1.0 / 4.0
            Beiwert(8) = -a / 24.0
            Beiwert(9) = b / 24.0
            Beiwert(10) = 1.0 / 4.0
            Beiwert(11) = a / 24.0
            Beiwert(12) = b / 24.0
            ' Example: p = 10, a = 2, b = 1 give VL = 20, so each corner gets 5 on its first DOF
            ' and the in_ corner gets 20·2/24 ≈ 1.67 and -20·1/24 ≈ -0.83 on the other two; the ±a
            ' and ±b terms of the four corners cancel, so the sum is p·a·b.
            Dim VL As Double = p(NElem) * a * b
            For l As Integer = 1 To 12
                Beiwert(l) = Beiwert(l) * VL
            Next l
            Dim nK = 3 * NA - 3
            Dim mK = 3 * NV - 3
            Dim lLast = 3 * NU - 3
            Dim jK = 3 * NOE - 3
            For l As Integer = 1 To 4
                If l = 1 Then
                    NBi = nK
                ElseIf l = 2 Then
                    NBi = mK
                ElseIf l = 3 Then
                    NBi = lLast
                ElseIf l = 4 Then
                    NBi = jK
                End If
                For j As Integer = 1 To 3
                    NBi = NBi + 1
                    NN = (l - 1) * 3 + j
                    q(NBi) = q(NBi) + Beiwert(NN)
                Next j
            Next l
        Next NElem
    End Sub

    ''' <summary>
    ''' Adds a point load at node NoteNumber: vl to DOF 3n-2, ym to 3n-1 and xm to 3n.
    ''' </summary>
    Private Sub SetNoteLoad(noteLoad As NoteFemLoad)
        Dim vA As Integer
        With noteLoad
            vA = .NoteNumber * 3
            q(vA - 2) += .vl
            q(vA - 1) += .ym
            q(vA) += .xm
        End With

        CheckAbsMaxLoadValue(noteLoad.vl)
        CheckAbsMaxLoadValue(noteLoad.xm)
        CheckAbsMaxLoadValue(noteLoad.ym)
    End Sub

    ''' <summary>
    ''' Builds the load vector q for load case LF from every FemLoadList entry with that LoadCase
    ''' and clears the reaction vector r; load types not listed here are ignored.
    ''' </summary>
    Private Sub Lasten(LF As Integer)
        ' ReDim gives a fresh zeroed q sized for N3 DOFs, so nothing from the previous load case
        ' remains; r must already have N3 + 1 slots, which GL_Loeser allocates before calling
        ' this.
        ReDim q(0 To N3)
        For i As Integer = 1 To N3
            q(i) = 0
            r(i) = 0
        Next i

        For i As Integer = 0 To m_FemLoadList.Count - 1
            If m_FemLoadList(i).LoadCase = LF Then
                If TypeOf m_FemLoadList(i) Is AreaFemLoad Then
                    SetAreaLoad(DirectCast(m_FemLoadList(i), AreaFemLoad))
                ElseIf TypeOf m_FemLoadList(i) Is LineFemLoad Then
                    SetLineLoad(DirectCast(m_FemLoadList(i), LineFemLoad))
                ElseIf TypeOf m_FemLoadList(i) Is FreeLineFemLoad Then
                    SetFreeLineLoad(DirectCast(m_FemLoadList(i), FreeLineFemLoad))
                ElseIf TypeOf m_FemLoadList(i) Is NoteFemLoad Then
                    SetNoteLoad(DirectCast(m_FemLoadList(i), NoteFemLoad))
                ElseIf TypeOf m_FemLoadList(i) Is PolygonFemLoad Then
                    SetPolygonLoad(DirectCast(m_FemLoadList(i), PolygonFemLoad))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Assembles the global stiffness matrix once, then for each load case restores it, adds loads
    ''' and springs, solves by banded Gaussian elimination and stores reactions and nodal results.
    ''' Storage is banded: a(i, k) holds row i, column i + k - 1, so column 1 is the diagonal and
    ''' only the upper triangle within NW columns is kept.
    ''' </summary>
    Private Sub GL_Loeser()
        Dim i, j, k, m, n, NBi, NN As Integer
        Dim NA, NV, NU, NOE As Integer
        Dim knI, knJ, knK, knL, mat As Integer
        Dim B As Double

        Dim Mt0(0 To 12, 0 To 12), Mt1(0 To 12, 0 To 12) As Double
        Dim alfa, betta, sss, s3, hhh, h3, AxBxC, u1, dt, dh, s33, t, e, u, kbm As Double
        Dim i1, i2, j1, j2, k1, k2, l2, m2, n2, o2, p2, q2, r2, s2, t2, u2, v2, w2, x2, y2, z2 As Double
        'Mt0  : Biegesteifigkeitsmatrix                          mit dem Index elex
        'Mt1  : Dehnsteifigkeitsmatrix                           mit dem Index elex
        '-------------------------- bilden der Steifigkeitsmatrix ---------------------
        Info("Aufstellen der Gesamtsteifigkeitsmatrix...")
        ReDim r(0 To N3)
        ReDim a(0 To N3, 0 To NW)
        ' A_1 keeps an unmodified copy of the assembled matrix, because elimination overwrites a
        ' in place.
        ReDim A_1(0 To N3, 0 To NW)
        ' m_fz holds one value per load case and node, used from index 1.
        ReDim m_fz(0 To m_maxLF, 0 To nK)

        '---------- Schleife ueber alle Elemente (mit dem LAMBDA-Index elex) ---------------
        For i = 1 To N3
            For k = 1 To NW
                a(i, k) = 0.0
            Next k
        Next i

        Dim elex As Integer = 0
        ' Each element contributes a 12 by 12 matrix for its four corners with three DOFs each.
        For Index_Elemente As Integer = 1 To nE
            '-------------------------------------------------------------------------
            'Materialkonstanten: E-Modul in kN/m^2, Wandstärke in m
            '                     t  = Wandstärke
            '                     e  = Elastizitätsmodul
            '                     u  = Querkontraktionszahl
            '                     kb = Beiwert der vorhandenen Steifigkeit
            '-------------------------------------------------------------------------
            mat = Element(Index_Elemente).ty
            t = pt(mat)
            e = em(mat)
            u = nue(mat)
            kbm = kb(mat)
            knI = Element(Index_Elemente).in_
            knJ = Element(Index_Elemente).jn
            knK = Element(Index_Elemente).kn
            knL = Element(Index_Elemente).ln

            ' Side lengths from the in_-jn and in_-ln edges; the element matrix below is built for
            ' an x by y rectangle.
            Dim x As Double = Knoten(knJ).X - Knoten(knI).X
            Dim y As Double = Knoten(knL).Y - Knoten(knI).Y
            ' The element matrix is rebuilt only when material or size differ from the previous
            ' element; otherwise Mt0 still holds the finished, scaled matrix and is reused. elex,
            ' alfa and betta are updated at the end of each pass for this check.
            If Index_Elemente = 1 Or elex <> mat Or x <> alfa Or y <> betta Then
                'unveraenderte elastische Matrix
                sss = x / y
                s3 = sss * sss

                hhh = y / x
                h3 = hhh * hhh
                AxBxC = x * y

                u1 = (1.0 - u)
                i2 = (42.0 - 12.0 * u + 60.0 * s3 + 60.0 * h3) / AxBxC
                i1 = (30.0 * sss + 3.0 * hhh + 12.0 * u * hhh) / y
                j1 = (30.0 * hhh + 3.0 * sss + 12.0 * u * sss) / x
                j2 = (-42.0 + 12.0 * u - 60.0 * s3 + 30.0 * h3) / AxBxC
                k1 = (30.0 * sss + 3.0 * u1 * hhh) / y
                k2 = (15.0 * hhh - 3.0 * sss - 12.0 * u * sss) / x
                l2 = (-42.0 + 12.0 * u - 60.0 * h3 + 30.0 * s3) / AxBxC
                m2 = (-15.0 * sss + 3.0 * hhh + 12.0 * u * hhh) / y
                n2 = (30.0 * hhh + 3.0 * u1 * sss) / x
                o2 = (42.0 - 12.0 * u - 30.0 * s3 - 30.0 * h3) / AxBxC
                p2 = (-15.0 * sss + 3.0 * u1 * hhh) / y
                q2 = (15.0 * hhh - 3.0 * u1 * sss) / x

                r2 = (20.0 * sss + 4.0 * u1 * hhh)
                s2 = (10.0 * sss - u1 * hhh)
                t2 = (10.0 * sss - 4.0 * u1 * hhh)
                u2 = (5.0 * sss + u1 * hhh)
                v2 = (20.0 * hhh + 4.0 * u1 * sss)
                w2 = (10.0 * hhh - 4.0 * u1 * sss)
                x2 = (10.0 * hhh - u1 * sss)
                y2 = (5.0 * hhh + u1 * sss)
                z2 = (15.0 * u)

                'Mt0 : Biegesteifigkeitsmatrix
                Mt0(1, 1) = i2
                Mt0(1, 2) = j1
                Mt0(1, 3) = -i1
                Mt0(1, 4) = l2
                Mt0(1, 5) = n2
                Mt0(1, 6) = m2
                Mt0(1, 7) = o2
                Mt0(1, 8) = q2
                Mt0(1, 9) = p2
                Mt0(1, 10) = j2
                Mt0(1, 11) = k2
                Mt0(1, 12) = -k1
                Mt0(2, 2) = v2
                Mt0(2, 3) = -z2
                Mt0(2, 4) = -n2
                Mt0(2, 5) = x2
                Mt0(2, 6) = 0.0
                Mt0(2, 7) = -q2
                Mt0(2, 8) = y2
                Mt0(2, 9) = 0.0
                Mt0(2, 10) = k2
                Mt0(2, 11) = w2
                Mt0(2, 12) = 0.0
                Mt0(3, 3) = r2
                Mt0(3, 4) = m2
                Mt0(3, 5) = 0.0
                Mt0(3, 6) = t2
                Mt0(3, 7) = -p2
                Mt0(3, 8) = 0.0
                Mt0(3, 9) = u2
                Mt0(3, 10) = k1
                Mt0(3, 11) = 0.0
                Mt0(3, 12) = s2
                Mt0(4, 4) = i2
                Mt0(4, 5) = -j1
                Mt0(4, 6) = -i1
                Mt0(4, 7) = j2
                Mt0(4, 8) = -k2
                Mt0(4, 9) = -k1
                Mt0(4, 10) = o2
                Mt0(4, 11) = -q2
                Mt0(4, 12) = p2
                Mt0(5, 5) = v2
                Mt0(5, 6) = z2
                Mt0(5, 7) = -k2
                Mt0(5, 8) = w2
                Mt0(5, 9) = 0.0
                Mt0(5, 10) = q2
                Mt0(5, 11) = y2
                Mt0(5, 12) = 0.0
                Mt0(6, 6) = r2
                Mt0(6, 7) = k1
                Mt0(6, 8) = 0.0
                Mt0(6, 9) = s2
                Mt0(6, 10) = -p2
                Mt0(6, 11) = 0.0
                Mt0(6, 12) = u2
                Mt0(7, 7) = i2
                Mt0(7, 8) = -j1
                Mt0(7, 9) = i1
                Mt0(7, 10) = l2
                Mt0(7, 11) = -n2
                Mt0(7, 12) = -m2
                Mt0(8, 8) = v2
                Mt0(8, 9) = -z2
                Mt0(8, 10) = n2
                Mt0(8, 11) = x2
                Mt0(8, 12) = 0.0
                Mt0(9, 9) = r2
                Mt0(9, 10) = -m2
                Mt0(9, 11) = 0.0
                Mt0(9, 12) = t2
                Mt0(10, 10) = i2
                Mt0(10, 11) = j1
                Mt0(10, 12) = i1
                Mt0(11, 11) = v2
                Mt0(11, 12) = z2
                Mt0(12, 12) = r2

                If kbm = 0.0 Then
                    For NBi = 1 To 12
                        For k = 1 To 12
                            Mt1(NBi, k) = 0.0
                        Next k
                    Next NBi
                End If

                '---------------------- bilden der Steifigkeitsmatrix ------------------------
                dt = e * t ^ 3 / 180.0 / (1 - u ^ 2)
                ' Second term scaled by kb; SetNewMaterial sets kb to 0, which makes dh zero for
                ' materials created there.
                dh = kbm * AxBxC / 1225.0
                'Berücksichtigung des vorhandenen Steifigkeit (Fundament)
                For NBi = 1 To 12
                    For k = NBi To 12
                        Mt0(NBi, k) = Mt0(NBi, k) * dt + Mt1(NBi, k) * dh
                    Next k
                Next NBi
                'Ergänzen der Elementsteifigkeitsmatrix
                For NBi = 2 To 12
                    For k = 1 To NBi - 1
                        Mt0(NBi, k) = Mt0(k, NBi)
                    Next k
                Next NBi
            End If

            ' Global DOF base 3n-3 of each corner node, so base + 1..3 are that node's DOFs.
            NA = 3 * knI - 3
            NV = 3 * knJ - 3
            NU = 3 * knK - 3
            NOE = 3 * knL - 3

            '------------ EINTRAGUNG IN DIE GESAMTMATRIX ------------
            For i = 1 To 4
                If i = 1 Then
                    NBi = NA
                ElseIf i = 2 Then
                    NBi = NV
                ElseIf i = 3 Then
                    NBi = NU
                ElseIf i = 4 Then
                    NBi = NOE
                End If
                For j = 1 To 3
                    NBi = NBi + 1
                    Dim mk As Integer = (i - 1) * 3 + j
                    For k = 1 To 4
                        If k = 1 Then m = NA
                        If k = 2 Then m = NV
                        If k = 3 Then m = NU
                        If k = 4 Then m = NOE
                        For ma As Integer = 1 To 3
                            ' NN is the band column of global column m + ma in row NBi; entries
                            ' left of the diagonal (NN ≤ 0) are dropped because the symmetric
                            ' upper band holds them. Example: row 4 and column 9 give NN = 6.
                            NN = m + ma + 1 - NBi
                            Dim kk As Integer = (k - 1) * 3 + ma
                            If NN > 0 Then
                                a(NBi, NN) += Mt0(mk, kk)
                            End If
                        Next ma
                    Next k
                Next j
            Next i

            '-------------------------------------------------------------------------
            elex = mat
            alfa = x
            betta = y
        Next Index_Elemente

        'Kopie der Gesamtsteifigkeitsmatrix 
        For i = 1 To N3
            For k = 1 To NW
                A_1(i, k) = a(i, k)
            Next k
        Next i


        '---------------------------löser------------------------------------------

        For LF As Integer = 1 To m_maxLF
            'Vorige Last aufheben
            If LF > 1 Then
                ' Each load case after the first starts from the saved matrix, since elimination
                ' and added springs changed a.
                For i = 1 To N3
                    For k = 1 To NW
                        a(i, k) = A_1(i, k)
                    Next k
                Next i
            End If

            ' Lasten resets q and r and fills q for this case.
            Lasten(LF)

            'Equilibrium
            Dim actionLoad As Double = 0.0
            Dim reactionLoad1 As Double = 0.0
            Dim reactionLoad3 As Double = 0.0

            'Belastung der Basis der Struktur
            For i = 1 To nK
                actionLoad += q(i * 3 - 2)
                reactionLoad3 += q(i * 3 - 1)
                reactionLoad1 += q(i * 3)
            Next i

            'Reaktionen generieren
            For i = 1 To NF
                r(NS(i)) = q(NS(i))
            Next i


            If ElasticBearing Then
                'Lagereinspannung aufbringen
                For i = 1 To NF
                    ' Adds spring stiffness Cfe(i) to the diagonal entry of supported DOF NS(i).
                    NBi = NS(i)
                    a(NBi, 1) += Cfe(i)
                Next i
            Else
                'Korrektur nur für nicht Einspannpositionen
                For i = 1 To NF
                    NBi = NS(i)
                    a(NBi, 1) = 1.0
                    q(NBi) = 0.0
                    For k = 2 To NW
                        a(NBi, k) = 0
                    Next k
                    For k = 2 To NW
                        m = NBi + 1 - k
                        If m <= 0 Then Exit For
                        a(m, k) = 0

                    Next k
                Next i
            End If

            '--------------------------Dreiecksmatrix--------------------------------------
            Info("Lösung des Gleichungssystems...")
            ' Forward elimination on the banded upper triangle: for pivot row NA each row m = NA +
            ' NV - 1 in the band is reduced by B times row NA. a(m, n) is the entry at column NA +
            ' k - 1, so the shift n = k - NV + 1 aligns both rows. B replaces a(NA, NV) for back
            ' substitution and q is reduced the same way.
            For NA = 1 To N3
                m = NA
                For NV = 2 To NW
                    m = m + 1
                    ' A zero diagonal is set to 1 so the division stays defined.
                    If a(NA, 1) = 0 Then a(NA, 1) = 1.0
                    B = a(NA, NV) / a(NA, 1)
                    n = 0
                    For k = NV To NW
                        n = n + 1
                        If m > N3 Then Exit For
                        a(m, n) = a(m, n) - B * a(NA, k)
                    Next k
                    If m <= N3 Then q(m) = q(m) - B * q(NA)
                    a(NA, NV) = B
                Next NV
                ' After this q(NA) is divided by the pivot and row NA holds multipliers, so back
                ' substitution needs no further division.
                q(NA) = q(NA) / a(NA, 1)
            Next NA

            '-------------------------------------berechnung der knotenwerte-------------------------------------------
            For j = 2 To N3
                ' Back substitution from row N3 - 1 down to 1, with q(N3) already final; each
                ' q(NA) subtracts the stored multipliers times the later solutions within the
                ' band, leaving q as the nodal displacements.
                NA = N3 - j + 1
                For NV = 2 To NW
                    NU = NA + NV - 1
                    If NU > N3 Then Exit For
                    q(NA) = q(NA) - a(NA, NV) * q(NU)
                Next NV
            Next j

            '--------------------------------berechnung der auflagerreaktionen -------------------------------------------
            Info("Berechnung der Auflagerreaktion...")
            If ElasticBearing Then
                'Lagerreaktion aufbringen
                For i = 1 To NF
                    NBi = NS(i)
                    ' Support reaction is the spring force Cfe(i) times the solved displacement of
                    ' that DOF.
                    r(NBi) = Cfe(i) * q(NBi)
                Next i
            Else
                'NS() = Lagerposition (welche Verformung q[] ist null)
                For i = 1 To NF
                    NBi = NS(i)
                    s33 = 0
                    'Lager - Matrixeinfluss
                    For j = 1 To NBi - 1
                        NU = NBi - j + 1
                        If NU > 0 And NU <= NW Then
                            s33 += q(j) * A_1(j, NU)
                        End If
                    Next j
                    For j = 1 To NW
                        NU = NBi + j - 1
                        If NU > 1 And NU <= N3 Then
                            s33 += q(NU) * A_1(NBi, j)
                        End If
                    Next j
                    r(NBi) = r(NBi) - s33
                Next i
            End If


            Dim actionForce As Double = 0.0
            Dim reactionForce1 As Double = 0.0
            Dim reactionForce3 As Double = 0.0

            'Kräftegleichgewicht
            For i = 1 To nK
                ' actionForce sums the reactions on DOF 3n-2 of all nodes; CheckSystemStable
                ' compares it with actionLoad.
                actionForce += r(i * 3 - 2)
                reactionForce3 += r(i * 3 - 1)
                reactionForce1 += r(i * 3)
            Next i

            ' Both lists get one entry per load case in order, so entry LF - 1 belongs to load
            ' case LF.
            m_StateOfEquilibrium.Add(New EquilibriumForces(LF.ToString(), actionLoad, actionForce))

            Dim lSum As New LoadSum()
            lSum.Action = actionLoad
            lSum.Reaction = actionForce
            m_ConditionOfEquilibrium.Add(lSum)

            'Lagerschleife
            'Bearing
            For Lag As Integer = 0 To BearingList.Bearing.Count - 1
                Dim CountNodes As Integer = BearingList.Bearing(Lag).Count
                For pos As Integer = 1 To CountNodes
                    ' The node's three reactions are passed to the bearing in the order 3n-2,
                    ' 3n-1, 3n.
                    NBi = BearingList.Bearing(Lag).KnotenNr(pos) * 3

                    'Lagerreaktionen bestimmen und in den Lastfall übertragen
                    BearingList.Bearing(Lag).SetSupportReaction(LF, pos, r(NBi - 2), r(NBi - 1), r(NBi))
                Next

                ' Runs after every node of the bearing has its reactions for LF.
                BearingList.Bearing(Lag).SetForcesPerLinealMeter(LF)
                BearingList.Bearing(Lag).SetTrapezoidalLoad(LF)
            Next Lag

            'Verformung des Knotens
            For i = 1 To nK
                ' Only DOF 3n-2 of each node is kept as result per load case.
                m_fz(LF, i) = q(3 * i - 2)
            Next i
        Next LF

        Dim sW As New System.Diagnostics.Stopwatch

        sW.Start()

        ' Extreme values are formed once all load cases are solved.
        For Lag As Integer = 0 To BearingList.Bearing.Count - 1
            Info("Extremwerte Auflager " + (Lag + 1).ToString())
            BearingList.Bearing(Lag).SetExtremeValues()
        Next

        Info("Extremwerte der Verformung")
        Set_fz_Extremwerte()

        ' CheckSystemStable reads maxfz and minfz, so it must run after Set_fz_Extremwerte.
        CheckSystemStable()
        CheckNoLoadsResulting()

        sW.Stop()

        BearingList.LF = -1
        BearingList.Combi = 0
        Info("FEM - FERTIG")
    End Sub

    ''' <summary>
    ''' Forwards a progress text to ProgressInfo handlers.
    ''' </summary>
    Private Sub Info(text As String)
        RaiseEvent ProgressInfo(Me, New ProcessInfoEventArgs(text))
    End Sub

    ''' <summary>
    ''' Builds combination values from m_fz and takes the overall maximum and minimum of the
    ''' evaluated extremes as maxfz and minfz.
    ''' </summary>
    Private Sub Set_fz_Extremwerte()
        m_Combifz = New FemCombinationValues(m_fz)

        Dim maxPerSupport As IFemSupportReactionEvaluationStategy = New FemMaximumPerSupport()
        maxPerSupport.Evaluated(m_Combifz.Ex)

        maxfz = maxPerSupport.Result.Max
        minfz = maxPerSupport.Result.Min
    End Sub

    ''' <summary>
    ''' Fixed-end moments Ma, Mb and end forces Va, Vb of a clamped beam from kA to kE under a
    ''' uniform load q on the part from LA to LE, with load parts outside the beam cut off; results
    ''' come back through the ByRef outputs.
    ''' </summary>
    Private Sub Cal_MaMbVaVb(ByRef q As Double, ByRef kA As Double, ByRef kE As Double, ByRef LA As Double, ByRef LE As Double, ByRef Ma As Double, ByRef Mb As Double, ByRef Va As Double, ByRef Vb As Double)
        Dim l As Double
        '!------------------------*
        '!  1.Grundsystem:        *
        '!   ** Grundmomente **   *
        '!------------------------*
        Dim LEZ As Double = LA - kA
        If LEZ < 0 Then LEZ = 0 'LEZ=Abstand LA zum Anfang
        Dim LRZ As Double = kE - LE
        If LRZ < 0 Then LRZ = 0
        ' LBel is the loaded length; l equals the beam length kE - kA.
        Dim LBel As Double = kE - kA - LEZ - LRZ
        l = LEZ + LBel + LRZ
        ' For a full-length load (LEZ = LRZ = 0) this gives Ma = q·l²/12 and Mb = -q·l²/12.
        ' Example with kA = 0, kE = 2, LA = 1, LE = 5, q = 6: LEZ = 1, LRZ = 0, LBel = 1, Ma =
        ' 0.625, Mb = -1.375.
        Ma = q / (12.0 * l ^ 2) * (4 * l * ((LBel + LRZ) ^ 3 - LRZ ^ 3) - 3 * ((LBel + LRZ) ^ 4 - LRZ ^ 4))
        Mb = -q / (12.0 * l ^ 2) * (4 * l * ((LBel + LEZ) ^ 3 - LEZ ^ 3) - 3 * ((LBel + LEZ) ^ 4 - LEZ ^ 4))
        ' End forces from moment equilibrium; in the example Va = 1.125 and Vb = 4.875, adding up
        ' to q·LBel = 6.
        Va = (q * LBel * (LBel / 2.0 + LRZ) + Ma + Mb) / l
        Vb = (q * LBel * (LBel / 2.0 + LEZ) - Ma - Mb) / l
    End Sub

    Private m_IsSystemUnstable As Boolean = False
    ''' <summary>
    ''' Set by CheckSystemStable during a calculation; only Clear resets it.
    ''' </summary>
    Public ReadOnly Property IsSystemUnstable() As Boolean
        Get
            Return m_IsSystemUnstable
        End Get
    End Property

    Public ReadOnly Property HasNoLoadsResulting() As Boolean
        Get
            Return m_HasNoLoadsResulting
        End Get
    End Property

    ''' <summary>
    ''' Marks the system unstable when an extreme of m_fz reaches 0.1 in magnitude, or when for any
    ''' load case the rounded difference between action and reaction exceeds 1% of the action.
    ''' Example: action 100 with reaction 99.5 passes (0.5 ≤ 1.0), with 98.9 it fails (1.1 &gt;
    ''' 1.0).
    ''' </summary>
    Private Sub CheckSystemStable()
        Dim colaps As Double = 0.1
        If System.Math.Abs(maxfz) >= colaps Or System.Math.Abs(minfz) >= colaps Then
            m_IsSystemUnstable = True
            Exit Sub
        End If
        For i As Integer = 0 To m_ConditionOfEquilibrium.Count - 1
            Dim lSum As LoadSum = m_ConditionOfEquilibrium(i)

            ' With zero action the limit rounds to 0, so any difference that stays above 0 at
            ' three decimals marks the system unstable.
            If System.Math.Round(System.Math.Abs(lSum.Action - lSum.Reaction), 3) > System.Math.Round(System.Math.Abs(lSum.Action) * 0.01, 3) Then
                m_IsSystemUnstable = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets HasNoLoadsResulting when the largest absolute action over all load cases is below
    ''' 0.001, which also holds when no load case was recorded.
    ''' </summary>
    Private Sub CheckNoLoadsResulting()
        Dim sum As Double = 0.0

        For i As Integer = 0 To m_ConditionOfEquilibrium.Count - 1
            Dim lSum As LoadSum = m_ConditionOfEquilibrium(i)

            sum = System.Math.Max(sum, System.Math.Abs(lSum.Action))
        Next

        m_HasNoLoadsResulting = sum < 0.001
    End Sub

#Region "Properties"

    Private m_HasNoLoadsResulting As Boolean = False

    ''' <summary>
    ''' Node count; N3 = 3·nK DOFs and the m_fz size derive from it.
    ''' </summary>
    Private m_nK As Integer
    Public Property nK() As Integer
        Get
            Return m_nK
        End Get
        Set(ByVal value As Integer)
            m_nK = value
        End Set
    End Property

    ''' <summary>
    ''' Element count; every element loop runs 1 to nE, so Element(1..nE) must be set.
    ''' </summary>
    Private m_nE As Integer
    Public Property nE() As Integer
        Get
            Return m_nE
        End Get
        Set(ByVal value As Integer)
            m_nE = value
        End Set
    End Property

    Private m_nEx As Integer
    Public Property nEx() As Integer
        Get
            Return m_nEx
        End Get
        Set(ByVal value As Integer)
            m_nEx = value
        End Set
    End Property

    Private m_nEy As Integer
    Public Property nEy() As Integer
        Get
            Return m_nEy
        End Get
        Set(ByVal value As Integer)
            m_nEy = value
        End Set
    End Property

    Private m_nKy As Integer
    Public Property nKy() As Integer
        Get
            Return m_nKy
        End Get
        Set(ByVal value As Integer)
            m_nKy = value
        End Set
    End Property

    Private m_nKy1 As Integer
    Public Property nKy1() As Integer
        Get
            Return m_nKy1
        End Get
        Set(ByVal value As Integer)
            m_nKy1 = value
        End Set
    End Property

    Private m_nKy2 As Integer
    Public Property nKy2() As Integer
        Get
            Return m_nKy2
        End Get
        Set(ByVal value As Integer)
            m_nKy2 = value
        End Set
    End Property

    Private m_nKx As Integer
    Public Property nKx() As Integer
        Get
            Return m_nKx
        End Get
        Set(ByVal value As Integer)
            m_nKx = value
        End Set
    End Property

    Private m_nKx1 As Integer
    Public Property nKx1() As Integer
        Get
            Return m_nKx1
        End Get
        Set(ByVal value As Integer)
            m_nKx1 = value
        End Set
    End Property

    Private m_nKx2 As Integer
    Public Property nKx2() As Integer
        Get
            Return m_nKx2
        End Get
        Set(ByVal value As Integer)
            m_nKx2 = value
        End Set
    End Property

    Private nb As Integer
    Private m_NI As Integer
    Public Property NI() As Integer
        Get
            Return m_NI
        End Get
        Set(ByVal value As Integer)
            m_NI = value
        End Set
    End Property

    ''' <summary>
    ''' Number of materials; SetNewMaterial increments it before use, so material numbers start at
    ''' 1.
    ''' </summary>
    Private nt As Integer
    ''' <summary>
    ''' Number of spring entries in NS and Cfe, held in slots 1 to NF.
    ''' </summary>
    Private NF As Integer
    ''' <summary>
    ''' NS(i) is the global DOF index supported by spring i, and Cfe(i) is that spring's stiffness.
    ''' </summary>
    Private NS() As Integer
    Private Cfe() As Double
    Private m_Cvz As Double = Default_Cvz
    Public Property Cvz() As Double
        Get
            Return m_Cvz
        End Get
        Set(ByVal value As Double)
            m_Cvz = value
        End Set
    End Property
    Private m_Cm As Double = Default_Cm
    Public Property Cm() As Double
        Get
            Return m_Cm
        End Get
        Set(ByVal value As Double)
            m_Cm = value
        End Set
    End Property

    ''' <summary>
    ''' Band width in matrix columns, set by Calculation.
    ''' </summary>
    Private NW As Integer
    ''' <summary>
    ''' Total DOF count 3·nK.
    ''' </summary>
    Private N3 As Integer
    Private m_maxfz As Double
    Public Property maxfz() As Double
        Get
            Return m_maxfz
        End Get
        Set(ByVal value As Double)
            m_maxfz = value
        End Set
    End Property
    Private m_minfz As Double
    Public Property minfz() As Double
        Get
            Return m_minfz
        End Get
        Set(ByVal value As Double)
            m_minfz = value
        End Set
    End Property
    Private m_maxLF As Integer
    Public Property maxLF() As Integer
        Get
            Return m_maxLF
        End Get
        Set(ByVal value As Integer)
            m_maxLF = value
        End Set
    End Property


    Private m_elasticBearing As Boolean
    Public Property ElasticBearing() As Boolean
        Get
            Return m_elasticBearing
        End Get
        Set(ByVal value As Boolean)
            m_elasticBearing = value
        End Set
    End Property

    Private m_SpringStandard As Boolean
    Public Property SpringStandard() As Boolean
        Get
            Return m_SpringStandard
        End Get
        Set(ByVal value As Boolean)
            m_SpringStandard = value
        End Set
    End Property

    ''' <summary>
    ''' Loads of all cases; Lasten filters them by LoadCase and dispatches by type.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public ReadOnly Property FemLoadList() As List(Of FemLoad)
        Get
            Return m_FemLoadList
        End Get
    End Property

    ''' <summary>
    ''' q is the load vector and after solving the displacements, p the per-element pressure of the
    ''' current area or polygon load, r the reactions, a the banded matrix under elimination, A_1
    ''' its assembled copy, and m_fz the DOF 3n-2 result per load case and node.
    ''' </summary>
    Private q(), p(), r() As Double, a(,) As Double, A_1(,) As Double, m_fz(,) As Double, m_Exfz(,,) As Double, m_Combifz As FemCombinationValues
    Private m_FemLoadList As New List(Of FemLoad)
    Private m_StateOfEquilibrium As New List(Of EquilibriumForces)
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Property StateOfEquilibrium() As List(Of EquilibriumForces)
        Get
            Return m_StateOfEquilibrium
        End Get
        Set(ByVal value As List(Of EquilibriumForces))
            m_StateOfEquilibrium = value
        End Set
    End Property

    Public ReadOnly Property CombiFz() As FemCombinationValues
        Get
            Return m_Combifz
        End Get
    End Property

    ''' <summary>
    ''' One LoadSum per solved load case, read by CheckSystemStable and CheckNoLoadsResulting.
    ''' </summary>
    Private m_ConditionOfEquilibrium As New List(Of LoadSum)
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public ReadOnly Property ConditionOfEquilibrium() As List(Of LoadSum)
        Get
            Return m_ConditionOfEquilibrium
        End Get
    End Property

    ''' <summary>
    ''' Total applied load and total support reaction on DOF 3n-2 for one load case.
    ''' </summary>
    Public Structure LoadSum
        Property Action() As Double
        Property Reaction() As Double
    End Structure

    ''' <summary>
    ''' Nodes and elements indexed from 1; SetKotenCount and SetElementCount allocate them.
    ''' </summary>
    Private m_Knoten() As KnotenType
    Private m_Element() As ElementType
    ''' <summary>
    ''' Material data by material number: modulus, Poisson's ratio, thickness and kb.
    ''' </summary>
    Private em(), nue(), pt(), kb() As Double
    Private m_AbsMaxLoadValue As Double = 0.0
    Public ReadOnly Property AbsMaxLoadValue() As Double
        Get
            Return m_AbsMaxLoadValue
        End Get
    End Property

    ''' <summary>
    ''' Returns the result array itself, so changes by the caller affect the stored results.
    ''' </summary>
    Public Function fz() As Double(,)
        Return m_fz
    End Function

    ''' <summary>
    ''' Result of DOF 3n-2 for node noteNumber in load case loadCase, both counted from 1.
    ''' </summary>
    Public Function fz(loadCase As Integer, noteNumber As Integer) As Double
        Return m_fz(loadCase, noteNumber)
    End Function

    Public Function Exfz(loadCombi As Integer, minMax As Byte, noteNumber As Integer) As Double
        Return m_Exfz(loadCombi, minMax, noteNumber)
    End Function

    Public Function Knoten(noteNumber As Integer) As KnotenType
        Return m_Knoten(noteNumber)
    End Function

    Public Function Element(elementNumber As Integer) As ElementType
        Return m_Element(elementNumber)
    End Function

    Public Sub SetKnoten(noteNumber As Integer, newNote As KnotenType)
        m_Knoten(noteNumber) = newNote
    End Sub

    ''' <summary>
    ''' ReDim discards existing nodes and allocates slots 0 to newCount; nodes are then set from 1
    ''' with SetKnoten.
    ''' </summary>
    Public Sub SetKotenCount(newCount As Integer)
        ReDim m_Knoten(newCount)
    End Sub

    Public Sub SetElement(elementNumber As Integer, newElement As ElementType)
        m_Element(elementNumber) = newElement
    End Sub

    ''' <summary>
    ''' ReDim discards existing elements and allocates slots 0 to newCount; elements are then set
    ''' from 1 with SetElement.
    ''' </summary>
    Public Sub SetElementCount(newCount As Integer)
        ReDim m_Element(newCount)
    End Sub

    Public Structure KnotenType
        Dim X As Double
        Dim Y As Double
    End Structure

    ''' <summary>
    ''' in_ is the reference corner: width runs from in_ to jn along X and height from in_ to ln
    ''' along Y, with kn diagonally opposite in_, as the free-line-load edges n1-n2 and n4-n3
    ''' assume. ty selects a material number from SetNewMaterial.
    ''' </summary>
    Public Structure ElementType
        Dim in_ As Integer
        Dim jn As Integer
        Dim kn As Integer
        Dim ln As Integer
        Dim ty As Byte
    End Structure
#End Region

#Region "Delegates"

    Public Delegate Sub ProgressInfoEventHandler(sender As Object, e As ProcessInfoEventArgs)
#End Region

End Class
