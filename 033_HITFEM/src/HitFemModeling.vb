''' <summary>
''' Singleton Pattern
''' </summary>
Public Class HitFemModeling
    Inherits SellaVia.FEM.FemModeling
    ''' <summary>
    ''' One shared instance, so the line list filled by one generation step stays visible to the
    ''' later steps.
    ''' </summary>
    Private Shared locModeling As HitFemModeling
    Private Shared locMutex As New System.Threading.Mutex


    Private _LineList As New ConstraintLineList
    Public ReadOnly Property LineList() As ConstraintLineList
        Get
            Return _LineList
        End Get
    End Property

    ''' <summary>
    ''' Protected, so outside code has to use GetInstance.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Singleton Pattern
    ''' </summary>
    Public Shared Function GetInstance() As HitFemModeling
        ' The mutex guards only the creation of the instance; callers then share the returned
        ' object without locking.
        locMutex.WaitOne()
        Try
            If (locModeling Is Nothing) Then
                locModeling = New HitFemModeling()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try
        Return locModeling
    End Function

    ''' <summary>
    ''' Empties the constraint lines as well, so each new net generation starts without lines from a
    ''' previous model.
    ''' </summary>
    Public Overrides Sub Clear()
        MyBase.Clear()
        'Clear Data of FemGeneration wich can be used in trhe FemLoadGenration, FemBearingGenration
        _LineList.Clear()
    End Sub

    ''' <summary>This Function Generates a empty Slab with no Steps. Only Rectangle with Constant Element Distance</summary>
    Public Sub SetNewRectangleSlab()

        Dim locKnoten As New SellaVia.FEM.FiniteElemente.KnotenType
        Dim locElement As SellaVia.FEM.FiniteElemente.ElementType
        Dim locX As Double
        Dim locy As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim K1 As Integer
        Dim lKn As Integer

        ' Element counts are the sums of each constraint line's n. The node counts follow as
        ' counts plus one.
        Me.FEM.nEy = 0
        For j = 0 To LineList.LineListY.Count - 1
            Me.FEM.nEy += LineList.LineListY(j).n
        Next
        Me.FEM.nEx = 0
        For i = 0 To LineList.LineListX.Count - 1
            Me.FEM.nEx += LineList.LineListX(i).n
        Next

        Me.FEM.nE = Me.FEM.nEx * Me.FEM.nEy
        Me.FEM.SetElementCount(FEM.nE)

        ' -----------   RECTANGLES   ------------
        Me.FEM.nKy = Me.FEM.nEy + 1
        Me.FEM.nKx = Me.FEM.nEx + 1
        Me.FEM.nK = Me.FEM.nKx * Me.FEM.nKy
        Me.FEM.SetKotenCount(FEM.nK)
        locX = 0
        locy = 0
        k = 0
        K1 = 0
        lKn = 0
        ' The first line includes its start node (k = 0). Later lines start at j = 1, because
        ' their start node is the end node of the previous line. Lines with n = 2 and 3 give 1 + 2
        ' + 3 = 6 x positions, which is nEx + 1.
        For i = 0 To LineList.LineListX.Count - 1
            ' -------   KNOTEN   --------
            If (i = 0) Then
                k = 0
            Else
                k = 1
            End If
            For j = k To LineList.LineListX.Item(i).n
                locX = LineList.LineListX.Item(i).x0 + j * LineList.LineListX.Item(i).FELen
                For l = 0 To LineList.LineListY.Count - 1
                    If (l = 0) Then
                        K1 = 0
                    Else
                        K1 = 1
                    End If
                    For m = K1 To LineList.LineListY.Item(l).n
                        locy = LineList.LineListY.Item(l).x0 + m * LineList.LineListY.Item(l).FELen
                        locKnoten.X = locX
                        locKnoten.Y = locy
                        lKn = lKn + 1
                        ' Nodes are numbered from 1, with x in the outer loop and y in the inner
                        ' loop. Node (column c, row r) is therefore (c - 1) * nKy + r, which
                        ' BearGen relies on.
                        Me.FEM.SetKnoten(lKn, locKnoten)
                    Next m
                Next l
            Next j
        Next i


        ' -------   ELEMENT   --------
        lKn = 0
        Dim ly As Integer
        ' Element corners run counter-clockwise in x-y. With nKy = 3, element 1 uses nodes 1, 4, 5
        ' and 2.
        For i = 1 To Me.FEM.nEx
            ly = (i - 1) * Me.FEM.nKy
            For l = 1 To Me.FEM.nEy
                lKn = lKn + 1
                locElement.in_ = ly + l
                locElement.jn = locElement.in_ + Me.FEM.nKy
                locElement.kn = locElement.jn + 1
                locElement.ln = locElement.in_ + 1
                locElement.ty = 1
                Me.FEM.SetElement(lKn, locElement)
            Next l
        Next i
    End Sub

    ''' <summary>
    ''' Builds an L-shaped mesh. All x lines except the last span only the first y line, and the
    ''' last x line spans the full height.
    ''' </summary>
    Public Sub SetNewLSlab()
        Dim locKnoten As New SellaVia.FEM.FiniteElemente.KnotenType
        Dim locElement As SellaVia.FEM.FiniteElemente.ElementType
        Dim locX As Double
        Dim locy As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim K1 As Integer
        Dim lKn As Integer
        Dim lEl As Integer

        Me.FEM.nEy = 0
        For j = 0 To LineList.LineListY.Count - 1
            Me.FEM.nEy += LineList.LineListY(j).n
        Next
        Me.FEM.nEx = 0
        For i = 0 To LineList.LineListX.Count - 1
            Me.FEM.nEx += LineList.LineListX(i).n
        Next
        ' nLx1 counts the x elements before the last line and nLy1 the y elements above the first
        ' line; their product is the cut-out block. With x lines n = 2, 3 and y lines n = 2, 4
        ' this gives nE = 30 - 8 = 22 and nK = 42 - 8 = 34.
        Dim nLx1 As Integer = Me.FEM.nEx - Me.LineList.LineListX(Me.LineList.LineListX.Count - 1).n
        Dim nLy1 As Integer = Me.FEM.nEy - Me.LineList.LineListY(0).n

        Me.FEM.nE = Me.FEM.nEx * Me.FEM.nEy - nLx1 * nLy1
        Me.FEM.SetElementCount(FEM.nE)

        Me.FEM.nKy = Me.FEM.nEy + 1
        ' nKy1 is the node count of a short column, 3 in the example above.
        Me.FEM.nKy1 = Me.FEM.nEy - nLy1 + 1
        Me.FEM.nKx = Me.FEM.nEx + 1
        Me.FEM.nKx1 = nLx1 + 1

        Me.FEM.nK = Me.FEM.nKx * Me.FEM.nKy - nLx1 * nLy1
        Me.FEM.SetKotenCount(FEM.nK)

        locX = 0
        locy = 0
        k = 0
        K1 = 0
        lKn = 0
        For i = 0 To LineList.LineListX.Count - 2
            ' -------   KNOTEN   --------
            If (i = 0) Then
                k = 0
            Else
                k = 1
            End If
            For j = k To LineList.LineListX.Item(i).n
                locX = LineList.LineListX.Item(i).x0 + j * LineList.LineListX.Item(i).FELen
                ' Only the first y line is meshed in the narrow part.
                For l = 0 To 0
                    If (l = 0) Then
                        K1 = 0
                    Else
                        K1 = 1
                    End If
                    For m = K1 To LineList.LineListY.Item(l).n
                        locy = LineList.LineListY.Item(l).x0 + m * LineList.LineListY.Item(l).FELen
                        locKnoten.X = locX
                        locKnoten.Y = locy
                        lKn = lKn + 1
                        Me.FEM.SetKnoten(lKn, locKnoten)
                    Next m
                Next l
            Next j
        Next i


        ' -------   ELEMENT   --------
        lEl = 0
        Dim ly As Integer
        For i = 1 To nLx1
            ly = (i - 1) * Me.FEM.nKy1
            For l = 1 To Me.FEM.nKy1 - 1
                lEl = lEl + 1
                locElement.in_ = ly + l
                locElement.jn = locElement.in_ + Me.FEM.nKy1
                locElement.kn = locElement.jn + 1
                locElement.ln = locElement.in_ + 1
                locElement.ty = 1
                Me.FEM.SetElement(lEl, locElement)
            Next l
        Next i

        '----Second Part

        lKn = lKn - (LineList.LineListY(0).n + 1)

        ' Before this loop the node counter steps back by one short column, from 9 to 6 in the
        ' example. The first wide column then rewrites those nodes at the same positions and
        ' continues up to full height, so it ends at node 34.
        For i = LineList.LineListX.Count - 1 To LineList.LineListX.Count - 1
            ' -------   KNOTEN   --------
            If (i = 0) Then
                k = 0
            Else
                k = 1
            End If
            ' Forces the shared column to be generated, because the previous one was overwritten
            ' rather than skipped.
            k = 0
            For j = k To LineList.LineListX.Item(i).n
                locX = LineList.LineListX.Item(i).x0 + j * LineList.LineListX.Item(i).FELen
                For l = 0 To LineList.LineListY.Count - 1
                    If (l = 0) Then
                        K1 = 0
                    Else
                        K1 = 1
                    End If
                    For m = K1 To LineList.LineListY.Item(l).n
                        locy = LineList.LineListY.Item(l).x0 + m * LineList.LineListY.Item(l).FELen
                        locKnoten.X = locX
                        locKnoten.Y = locy
                        lKn = lKn + 1
                        Me.FEM.SetKnoten(lKn, locKnoten)
                    Next m
                Next l
            Next j
        Next i
        For i = nLx1 + 1 To Me.FEM.nEx
            ' The wide part starts after (nKx1 - 1) short columns. In the example, i = 3 gives ly
            ' = 6, so its first element begins at node 7.
            ly = (Me.FEM.nKx1 - 1) * Me.FEM.nKy1 + (i - nLx1 - 1) * Me.FEM.nKy
            For l = 1 To Me.FEM.nKy - 1
                lEl = lEl + 1
                locElement.in_ = ly + l
                locElement.jn = locElement.in_ + Me.FEM.nKy
                locElement.kn = locElement.jn + 1
                locElement.ln = locElement.in_ + 1
                locElement.ty = 1
                Me.FEM.SetElement(lEl, locElement)
            Next l
        Next i
    End Sub

    ''' <summary>
    ''' Encloses the whole L outline with six corner nodes, so it needs the counters set by
    ''' SetNewLSlab. In the example these are nodes 1, 28, 34, 13, 9 and 3: origin, far bottom, far
    ''' top, inner top, inner corner and top of the first short column.
    ''' </summary>
    Public Overridable Sub SetLAreaLoad(ByVal LF As Integer, ByVal p As Double, ByVal Text As String, ByVal ShortText As String)

        Dim tmpLast As New SellaVia.FEM.AreaFemLoad
        tmpLast.LoadCase = LF
        tmpLast.Text = Text
        tmpLast.ShortText = ShortText

        tmpLast.K1F = 1
        ' The element range is set to 1 through nE, the whole mesh.
        tmpLast.K2F = Me.FEM.nE
        tmpLast.PF = p
        tmpLast.TeilLast = False
        With tmpLast
            Dim pt As New System.Drawing.PointF
            Dim z As Integer
            pt.X = Me.FEM.Knoten(1).X
            pt.Y = Me.FEM.Knoten(1).Y
            .Punkt.Add(pt)
            z = Me.FEM.nK - Me.FEM.nKy + 1
            pt.X = Me.FEM.Knoten(z).X
            pt.Y = Me.FEM.Knoten(z).Y
            .Punkt.Add(pt)
            pt.X = Me.FEM.Knoten(Me.FEM.nK).X
            pt.Y = Me.FEM.Knoten(Me.FEM.nK).Y
            .Punkt.Add(pt)
            z = (Me.FEM.nKx1 - 1) * Me.FEM.nKy1 + Me.FEM.nKy
            pt.X = Me.FEM.Knoten(z).X
            pt.Y = Me.FEM.Knoten(z).Y
            .Punkt.Add(pt)
            z = Me.FEM.nKx1 * Me.FEM.nKy1
            pt.X = Me.FEM.Knoten(z).X
            pt.Y = Me.FEM.Knoten(z).Y
            .Punkt.Add(pt)
            pt.X = Me.FEM.Knoten(Me.FEM.nKy1).X
            pt.Y = Me.FEM.Knoten(Me.FEM.nKy1).Y
            .Punkt.Add(pt)
        End With
        Me.FEM.FemLoadList.Add(tmpLast)
    End Sub

End Class
