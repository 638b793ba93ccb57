' Builds a rectangular plate mesh in the FiniteElemente store and appends loads to its FemLoadList
' as AreaFemLoad, NoteFemLoad, LineFemLoad or FreeLineFemLoad objects. SetNewRectangleSlab has to
' run before SetAreaLoad and any side-based SetLineLoad, because these read node numbers and
' coordinates from the mesh. Node loads take a node number directly, and free line loads take
' coordinates directly. Calculation then solves the store and calls Set_MinMax on the bearing
' list. GetInstance hands out one shared instance.
Imports System.Drawing
Imports System.Threading

Public Class FemModeling


#Region "Singleton"

	Private Shared locModeling As FemModeling
	''' <summary>
	''' Serializes the first creation, so concurrent first callers still end up with one instance.
	''' </summary>
	Private Shared locMutex As New Mutex()
	Protected FEM As FiniteElemente
	Protected Sub New()
		FEM = FiniteElemente.GetInstance
	End Sub
	Public Shared Function GetInstance() As FemModeling
		locMutex.WaitOne()
		Try
			If (locModeling Is Nothing) Then
				locModeling = New FemModeling()
			End If
		Finally
			locMutex.ReleaseMutex()
		End Try
		Return locModeling
	End Function

#End Region


	Public Enum eLineLoadSide
		Left = 1
		Right = 2
		Top = 3
		Bottom = 4
		NetAnchoring = 5
		' Other spellings of the same sides (033).
		Down = Bottom
		X12 = Bottom
		Start = Bottom
		Globale_Z_Richtung_g = Bottom
		Up = Left
		Y01 = Left
		linker_Rand = Left
		Y10 = Right
		rechter_Rand = Right
		Totale_Verteilungslänge_g = NetAnchoring
	End Enum

	''' <summary>
	''' Target element edge length. The mesh uses the largest whole number of elements whose size is
	''' not below this value.
	''' </summary>
	Protected dxy As Double = 0.2

	Public Overridable Sub Clear()

		FEM.Clear()

	End Sub

	Public Sub SetNewRectangleSlab(lx As Double, ly As Double)

		' Int floors the count, so dx is at least dxy. For example, lx = 5.1 gives Int(25.5) = 25
		' elements of 0.204 each. Spans must be at least dxy to get a nonzero count.
		Dim dx = lx / Int(lx / dxy)
		Dim dy = ly / Int(ly / dxy)

		' CInt rounds the quotient back to the whole element count, absorbing floating error such
		' as 24.9999.
		FEM.nEy = CInt(ly / dy)
		FEM.nEx = CInt(lx / dx)

		FEM.nE = FEM.nEx * FEM.nEy
		FEM.SetElementCount(FEM.nE)

		FEM.nKy = FEM.nEy + 1
		FEM.nKx = FEM.nEx + 1
		FEM.nK = FEM.nKx * FEM.nKy
		FEM.SetKotenCount(FEM.nK)

		Dim i, j, k, m As Integer
		Dim x As Double
		Dim Kt As FiniteElemente.KnotenType
		Dim el As FiniteElemente.ElementType

		' Nodes are numbered column by column, starting at 1. Node m = (j-1)*nKy + k lies at
		' ((j-1)dx, (k-1)dy). With nKy = 4, column 2 row 3 is node 7.
		For j = 1 To FEM.nKx
			x = (j - 1) * dx
			i = (j - 1) * FEM.nKy
			For k = 1 To FEM.nKy
				m = k + i
				Kt.X = x
				Kt.Y = (k - 1) * dy
				FEM.SetKnoten(m, Kt)
			Next
		Next

		m = 0

		For j = 1 To FEM.nEx

			i = (j - 1) * FEM.nKy

			For k = 1 To FEM.nEy
				m = m + 1
				' The element's nodes are its lower-left node, the node one column to the right,
				' the node above that, and the node above the start, so the corners run
				' counterclockwise.
				el.in_ = i + k
				el.jn = el.in_ + FEM.nKy
				el.kn = el.jn + 1
				el.ln = el.in_ + 1
				el.ty = 1
				FEM.SetElement(m, el)
			Next
		Next
	End Sub

	Public Overridable Sub SetAreaLoad(LF As Integer, p As Double, Text As String, ShortText As String)
		Dim FemLoad As New AreaFemLoad
		FemLoad.LoadCase = LF
		FemLoad.Text = Text
		FemLoad.ShortText = ShortText
		' The whole mesh is loaded, elements 1 to nE. The outline is the four corner nodes taken
		' counterclockwise: with nKx = 3 and nKy = 4 these are nodes 1, 9, 12 and 4.
		FemLoad.K1F = 1
		FemLoad.K2F = FEM.nE
		FemLoad.PF = p
		FemLoad.TeilLast = False
		With FemLoad
			Dim pt As PointF
			pt.X = FEM.Knoten(1).X
			pt.Y = FEM.Knoten(1).Y
			.Punkt.Add(pt)
			pt.X = FEM.Knoten(FEM.nK - FEM.nKy + 1).X
			pt.Y = FEM.Knoten(FEM.nK - FEM.nKy + 1).Y
			.Punkt.Add(pt)
			pt.X = FEM.Knoten(FEM.nK).X
			pt.Y = FEM.Knoten(FEM.nK).Y
			.Punkt.Add(pt)
			pt.X = FEM.Knoten(FEM.nKy).X
			pt.Y = FEM.Knoten(FEM.nKy).Y
			.Punkt.Add(pt)
		End With
		FEM.FemLoadList.Add(FemLoad)
	End Sub

	Public Overridable Sub SetPartAreaLoad(LF As Integer, p As Double, xA As Double, yA As Double, xE As Double, yE As Double, Text As String, ShortText As String)
		Dim FemLoad As New AreaFemLoad
		FemLoad.LoadCase = LF
		FemLoad.Text = Text
		FemLoad.ShortText = ShortText
		' The full element range is kept, but the given rectangle becomes the outline. The corners
		' run counterclockwise when xE > xA and yE > yA.
		FemLoad.K1F = 1
		FemLoad.K2F = FEM.nE
		FemLoad.PF = p
		FemLoad.TeilLast = True
		With FemLoad
			Dim pt As PointF
			pt.X = xA
			pt.Y = yA
			.Punkt.Add(pt)
			pt.X = xE
			pt.Y = yA
			.Punkt.Add(pt)
			pt.X = xE
			pt.Y = yE
			.Punkt.Add(pt)
			pt.X = xA
			pt.Y = yE
			.Punkt.Add(pt)
		End With
		FEM.FemLoadList.Add(FemLoad)
	End Sub

	Public Overridable Sub SetNoteLoad(LF As Byte, Vz As Double, Mx As Double, My As Double, noteNumber As Integer, Text As String, ShortText As String)

		' The node number is stored as given, and no mesh lookup happens here.
		Dim FemLoad As New NoteFemLoad
		FemLoad.LoadCase = LF
		FemLoad.Text = Text
		FemLoad.ShortText = ShortText
		FemLoad.NoteNumber = noteNumber
		FemLoad.vl = Vz
		FemLoad.xm = Mx
		FemLoad.ym = My
		FEM.FemLoadList.Add(FemLoad)

	End Sub

	Public Overridable Sub SetLineLoad(LF As Byte, p As Double, mtx As Double, mty As Double, Lage As eLineLoadSide, IsOptional As Boolean, Text As String, ShortText As String)

		' Passes zero for K1, K2 and NoteStep, which only the NetAnchoring side reads.
		SetLineLoad(LF, p, mtx, mty, Lage, IsOptional, 0, 0, 0, Text, ShortText)

	End Sub

	''' <summary>033 leaves out the values it does not set; without a side the nodes K1 to K2 are loaded.</summary>
	Public Overridable Sub SetLineLoad(LF As Byte, Optional p As Double = 0, Optional mtx As Double = 0, Optional mty As Double = 0, Optional Lage As eLineLoadSide = eLineLoadSide.NetAnchoring, Optional IsOptional As Boolean = False, Optional K1 As Integer = 0, Optional K2 As Integer = 0, Optional NoteStep As Integer = 0, Optional Text As String = "", Optional ShortText As String = "")

		' The skip test uses the sum of the values, so p = 1 with mtx = -1 counts as empty and
		' nothing is added.
		If IsOptional And System.Math.Abs(p + mtx + mty) < 0.001 Then Return

		Dim FemLoad As New LineFemLoad
		FemLoad.LoadCase = LF
		FemLoad.Text = Text
		FemLoad.ShortText = ShortText

		Select Case Lage
			Case eLineLoadSide.Left
				FemLoad.K1L = 1
				FemLoad.K2L = FEM.nKy
				FemLoad.PL = p
				FemLoad.mtx = mtx
				FemLoad.mty = mty
				FemLoad.NoteStep = 1
			Case eLineLoadSide.Right
				' First node of the last column. With nKx = 3 and nKy = 4, the right edge is nodes
				' 9 to 12.
				FemLoad.K1L = FEM.nKy * (FEM.nKx - 1) + 1
				FemLoad.K2L = FemLoad.K1L + FEM.nKy - 1
				FemLoad.PL = p
				FemLoad.mtx = mtx
				FemLoad.mty = mty
				FemLoad.NoteStep = 1
			Case eLineLoadSide.Top
				' Top edge: y = ly, the last node of each column, nodes nKy..nK.
				FemLoad.K1L = FEM.nKy
				FemLoad.K2L = FEM.nK
				FemLoad.PL = p
				FemLoad.mtx = mtx
				FemLoad.mty = mty
				FemLoad.NoteStep = FEM.nKy
			Case eLineLoadSide.Bottom
				FemLoad.K1L = 1
				' The bottom edge is the first node of each column, stepping by nKy: nodes 1, 5
				' and 9 for the example mesh.
				FemLoad.K2L = FEM.nKy * (FEM.nKx - 1) + 1
				FemLoad.PL = p
				FemLoad.mtx = mtx
				FemLoad.mty = mty
				FemLoad.NoteStep = FEM.nKy
			Case eLineLoadSide.NetAnchoring
				FemLoad.K1L = K1
				FemLoad.K2L = K2
				FemLoad.PL = p
				FemLoad.mtx = mtx
				FemLoad.mty = mty
				FemLoad.NoteStep = NoteStep
		End Select

		With FemLoad
			' Start and end coordinates are read from the mesh, so K1L and K2L must be existing
			' node numbers.
			.xA = FEM.Knoten(.K1L).X
			.yA = FEM.Knoten(.K1L).Y
			.xE = FEM.Knoten(.K2L).X
			.yE = FEM.Knoten(.K2L).Y
		End With

		FEM.FemLoadList.Add(FemLoad)

	End Sub

	Public Overridable Sub SetFreeLineLoad(LF As Integer, Direction As String, X As Double, Y As Double, l As Double, q As Double, IsOptional As Boolean, Text As String, ShortText As String)
		If IsOptional And System.Math.Abs(q) < 0.001 Then Return
		Dim FemLoad As New FreeLineFemLoad
		With FemLoad
			.LoadCase = LF
			.Text = Text
			.ShortText = ShortText
			.Direction = Direction
			.xA = X
			.yA = Y
			.l = l
			.q = q
			' Direction is matched case-insensitively. Any other value leaves xE and yE unset.
			Select Case UCase(Direction)
				Case "X"
					.yE = .yA
					.xE = .xA + l
				Case "Y"
					.xE = .xA
					.yE = .yA + l
			End Select
		End With
		FEM.FemLoadList.Add(FemLoad)
	End Sub

	Public Overridable Sub Calculation()
		FEM.Calculation()
		' Set_MinMax runs after the solve on each Calculation.
		FemBearingList.GetInstance.Set_MinMax()
	End Sub

End Class
