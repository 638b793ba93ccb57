' Models tension bars and loads them from a Jet database. A TensionBar is built either the legacy
' way (diameter, length, point and bar type) or from a name plus cut offset, cut start and plan
' delta, with its parts attached afterwards through Part. GetBounds and GetGreatestLengthDiameter
' derive sizes from those parts. TensionBarFactory turns a DataTable of bar rows into a
' TensionBarList, running one parts query per row keyed by the row's ID and mapping each part row
' to a length or conduit part. TensionBars is a simple collector that adds bars to its own
' TensionBarList.
Imports System.Collections.Generic
Imports OleDb = JetOleDb

Public Class TensionBar
	Implements ITensionBar

	Private m_name As String = String.Empty

	''' <summary>
	''' Stays Nothing until Part is assigned; until then GetBounds leaves its outputs untouched and
	''' GetGreatestLengthDiameter returns 0.
	''' </summary>
	Private m_parts As IList(Of ITensionBarPart) = Nothing


	<Obsolete>
	Private _ds As Double

	<Obsolete>
	Private _l As Double

	<Obsolete>
	Private _dxPoints As IdxPoint

	<Obsolete>
	Private _barType As Integer

	''' <summary>
	''' Veraltet
	''' </summary>
	''' <param name="ds"></param>
	''' <param name="l"></param>
	''' <param name="dx"></param>
	''' <param name="y"></param>
	''' <param name="barType"></param>
	<Obsolete>
	Public Sub New(ds As Double, l As Double, dx As Double, y As Double, barType As Integer)
		_ds = ds
		_l = l
		_dxPoints = New dxPoint(dx, y)
		_barType = barType
	End Sub

	''' <summary>
	''' This form leaves the legacy diameter, length and bar type at 0. Only the legacy point is
	''' filled in, so callers of dxPoint still get a position.
	''' </summary>
	Public Sub New(name As String,
					cutOffsetX As Double, cutOffsetY As Double,
					cutStartX As Double, cutStartY As Double,
					planDeltaX As Double, planDeltaY As Double)
		m_name = name
		CutOffset = New dxPoint(cutOffsetX, cutOffsetY)
		CutStart = New dxPoint(cutStartX, cutStartY)
		PlanDelta = New dxPoint(planDeltaX, planDeltaY)

		' The legacy point combines the plan delta X with the cut offset Y; for example,
		' planDeltaX 40 and cutOffsetY 15 give (40, 15).
		_dxPoints = New dxPoint(planDeltaX, cutOffsetY)
	End Sub

#Region "Legacy"

	''' <summary>
	''' Veraltet; verwende GetBounds()
	''' </summary>
	Public ReadOnly Property ds() As Double Implements ITensionBar.ds
		Get
			Return _ds
		End Get
	End Property

	''' <summary>
	''' Veraltet; verwende PlanDelta
	''' </summary>
	Public ReadOnly Property dxPoint() As IdxPoint Implements ITensionBar.dxPoint
		Get
			Return _dxPoints
		End Get
	End Property

	''' <summary>
	''' Veraltet; verwende GetBounds()
	''' </summary>
	Public ReadOnly Property l() As Double Implements ITensionBar.l
		Get
			Return _l
		End Get
	End Property

	''' <summary>
	''' Veraltet; verwende CutOffset/-Start/PlanDelta
	''' </summary>
	Public ReadOnly Property BarType() As Integer Implements ITensionBar.BarType
		Get
			Return _barType
		End Get
	End Property

#End Region

	''' <summary>
	''' The interface exposes Part read-only and forwards to the public Part property, which can
	''' also be set.
	''' </summary>
	Private ReadOnly Property IGeometry_Part As IList(Of ITensionBarPart) Implements ITensionBar.Part
		Get
			Return Part
		End Get
	End Property

	Public Property Part As IList(Of ITensionBarPart)
		Get
			Return m_parts
		End Get
		Set
			m_parts = Value
		End Set
	End Property

	''' <summary>
	''' These three points are settable after construction, while the interface only reads them.
	''' </summary>
	Public Property CutOffset As IdxPoint

	Public Property CutStart As IdxPoint

	Public Property PlanDelta As IdxPoint

	Private ReadOnly Property IGeometry_CutOffset As IdxPoint Implements ITensionBar.CutOffset
		Get
			Return CutOffset
		End Get
	End Property

	Private ReadOnly Property IGeometry_CutStart As IdxPoint Implements ITensionBar.CutStart
		Get
			Return CutStart
		End Get
	End Property

	Private ReadOnly Property IGeometry_PlanDelta As IdxPoint Implements ITensionBar.PlanDelta
		Get
			Return PlanDelta
		End Get
	End Property


	''' <summary>
	''' Both outputs are reset to 0 only when Part is set; otherwise the caller's values come back
	''' unchanged. Only length and conduit parts count, and any other part type is skipped. For
	''' example, a length part of 200 with ds 12 plus a conduit of length 50 with Diameter 20 gives
	''' length 250 and greatestDiameter 20.
	''' </summary>
	Public Sub GetBounds(ByRef length As Double, ByRef greatestDiameter As Double) Implements ITensionBar.GetBounds
		If Part IsNot Nothing Then
			length = 0.0
			greatestDiameter = 0.0
			For Each barPart As ITensionBarPart In Me.Part
				If TypeOf barPart Is ITensionBarPartLength Then
					With DirectCast(barPart, ITensionBarPartLength)
						length += .Length
						greatestDiameter = Math.Max(greatestDiameter, .ds)
					End With
				ElseIf TypeOf barPart Is ITensionBarPartConduit Then
					With DirectCast(barPart, ITensionBarPartConduit)
						length += .Length
						greatestDiameter = Math.Max(greatestDiameter, .Diameter)
					End With
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Unlike GetBounds, conduits are ignored here. A bar made only of conduits, or one with no
	''' parts, yields 0.
	''' </summary>
	Public Function GetGreatestLengthDiameter() As Double Implements ITensionBar.GetGreatestLengthDiameter
		Dim result As Double = 0.0
		If Part IsNot Nothing Then
			For Each barPart As ITensionBarPart In Me.Part
				If TypeOf barPart Is ITensionBarPartLength Then
					With DirectCast(barPart, ITensionBarPartLength)
						result = Math.Max(result, .ds)
					End With
				End If
			Next
		End If
		Return result
	End Function
End Class

Public Class TensionBarFactory
	Implements IDisposable

	''' <summary>
	''' Supplied by the caller. OleDbDataAdapter.Fill opens it when it is closed and restores that
	''' state afterwards, so no explicit open is needed.
	''' </summary>
	Private m_connection As OleDb.OleDbConnection = Nothing
	Private disposedValue As Boolean = False      ' Ermittelt überflüssige Aufrufe

	Public Sub New(ByRef connection As JetOleDb.OleDbConnection)
		m_connection = connection
	End Sub

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			m_connection = Nothing
		End If
		Me.disposedValue = True
	End Sub

	' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	Private Function createTensionBar(table As DataTable) As IGraphicItem
		' A missing table yields Nothing rather than an empty list.
		If table Is Nothing Then Return Nothing
		Return createTensionBar(table.Rows)
	End Function

	''' <summary>
	''' An empty row set also yields Nothing. Otherwise bars keep the row order, and a Nothing
	''' result for a row is left out.
	''' </summary>
	Private Function createTensionBar(rows As DataRowCollection) As IGraphicItem
		If rows Is Nothing OrElse rows.Count = 0 Then Return Nothing
		Dim list As TensionBarList = New TensionBarList()
		For Each row As DataRow In rows
			Dim tensionBar As ITensionBar = createTensionBar(row)
			If tensionBar IsNot Nothing Then
				list.Add(tensionBar)
			End If
		Next
		Return list
	End Function

	''' <summary>
	''' Column mapping: Name, then OffsetX and OffsetY as the cut offset, StartX and StartY as the
	''' cut start, and dx as the plan delta X, with plan delta Y fixed at 0. The ID column then
	''' drives a separate parts query, so each bar row costs one extra database round trip.
	''' </summary>
	Private Function createTensionBar(row As DataRow) As ITensionBar
		Dim tensionBar As TensionBar = New TensionBar(CType(row("Name"), System.String),
		CType(row("OffsetX"), System.Double), CType(row("OffsetY"), System.Double),
		CType(row("StartX"), System.Double), CType(row("StartY"), System.Double),
		CType(row("dx"), System.Double), 0.0)

		If tensionBar IsNot Nothing Then
			Dim id As Integer = CType(row("ID"), System.Int32)
			tensionBar.Part = createTensionBarParts(id)
		End If
		Return tensionBar
	End Function

	''' <summary>
	''' Returns a read-only wrapper, so callers cannot add parts. A missing table gives an empty
	''' list, not Nothing. Each row adds exactly one entry.
	''' </summary>
	Public Function createTensionBarParts(id As Integer) As IList(Of ITensionBarPart)
		Dim list As New List(Of ITensionBarPart)
		Dim table As DataTable = execute(getShearReinforcementPartQuery(id))
		If table IsNot Nothing Then
			For Each row As DataRow In table.Rows
				list.Add(createTensionBarPart(row))
			Next
		End If

		Return list.AsReadOnly
	End Function

	''' <summary>
	''' The length test runs first, so a row with a non-zero Length and a non-zero ConduitID becomes
	''' a length part. With Option Strict Off, the row values are converted to the constructor
	''' parameter types at run time. A row matching neither test yields Nothing.
	''' </summary>
	Private Function createTensionBarPart(row As DataRow) As ITensionBarPart
		If isPartLength(row) Then
			Return New TensionBarPartLength(
				row.Item("Length"), row.Item("LengthRotation"),
				row.Item("IsStainlessSteel"), row.Item("Diameter")
			)
		ElseIf isPartConduit(row) Then
			Return New TensionBarPartConduit(
				row.Item("ConduitName"), row.Item("IsStainlessSteel"),
				row.Item("ConduitA"), row.Item("ConduitB"),
				row.Item("ConduitT"), row.Item("ConduitH"),
				row.Item("ConduitDiameter"), row.Item("ConduitLength"),
				row.Item("ConduitInnerLengthPlan"),
				row.Item("ConduitEndLengthCut"), row.Item("ConduitSkewLengthCut")
			)
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Either value being non-zero is enough; for example, Length 0 with LengthRotation 90 still
	''' counts as a length part.
	''' </summary>
	Private Function isPartLength(row As DataRow) As Boolean
		Return CDbl(row.Item("Length")) <> 0.0 OrElse
			   CDbl(row.Item("LengthRotation")) <> 0.0
	End Function

	Private Function isPartConduit(row As DataRow) As Boolean
		Return CInt(row.Item("ConduitID")) <> 0
	End Function

	''' <summary>
	''' OleDb binds parameters by position, not by name, so they must be added in the order the
	''' stored query declares them: main type, sub type, load range, element height, nomC, norm.
	''' </summary>
	Private Function getTensionBarQuery(mainType As String, subType As String, loadRange As String, elementHeight As Double, nomC As Double, norm As String) As OleDb.OleDbCommand
		Dim command As OleDb.OleDbCommand = New OleDb.OleDbCommand("qryTensionBarByMTandSTandLRandEHandNCandNorm", m_connection)
		command.CommandType = CommandType.StoredProcedure

		Dim _MainType As OleDb.OleDbParameter = New OleDb.OleDbParameter("@MainType", OleDb.OleDbType.VarChar)
		_MainType.Value = mainType
		command.Parameters.Add(_MainType)

		Dim _SubType As OleDb.OleDbParameter = New OleDb.OleDbParameter("@SubType", OleDb.OleDbType.VarChar)
		_SubType.Value = subType
		command.Parameters.Add(_SubType)

		Dim _LoadRange As OleDb.OleDbParameter = New OleDb.OleDbParameter("@LoadRange", OleDb.OleDbType.VarChar)
		_LoadRange.Value = loadRange
		command.Parameters.Add(_LoadRange)

		Dim _ElementsHeight As OleDb.OleDbParameter = New OleDb.OleDbParameter("@ElementHeight", OleDb.OleDbType.Double)
		_ElementsHeight.Value = elementHeight
		command.Parameters.Add(_ElementsHeight)

		Dim _NomC As OleDb.OleDbParameter = New OleDb.OleDbParameter("@NomC", OleDb.OleDbType.Double)
		_NomC.Value = nomC
		command.Parameters.Add(_NomC)

		Dim _Norm As OleDb.OleDbParameter = New OleDb.OleDbParameter("@Norm", OleDb.OleDbType.VarChar)
		_Norm.Value = norm
		command.Parameters.Add(_Norm)

		Return command
	End Function


	''' <summary>
	''' Same parameters and order as getTensionBarQuery, but runs the base-bar query instead.
	''' </summary>
	Private Function getTensionBarBaseQuery(mainType As String, subType As String, loadRange As String, elementHeight As Double, nomC As Double, norm As String) As OleDb.OleDbCommand
		Dim command As OleDb.OleDbCommand = New OleDb.OleDbCommand("qryTensionBarBaseByMTandSTandLRandEHandNCandNorm", m_connection)
		command.CommandType = CommandType.StoredProcedure

		Dim _MainType As OleDb.OleDbParameter = New OleDb.OleDbParameter("@MainType", OleDb.OleDbType.VarChar)
		_MainType.Value = mainType
		command.Parameters.Add(_MainType)

		Dim _SubType As OleDb.OleDbParameter = New OleDb.OleDbParameter("@SubType", OleDb.OleDbType.VarChar)
		_SubType.Value = subType
		command.Parameters.Add(_SubType)

		Dim _LoadRange As OleDb.OleDbParameter = New OleDb.OleDbParameter("@LoadRange", OleDb.OleDbType.VarChar)
		_LoadRange.Value = loadRange
		command.Parameters.Add(_LoadRange)

		Dim _ElementsHeight As OleDb.OleDbParameter = New OleDb.OleDbParameter("@ElementHeight", OleDb.OleDbType.Double)
		_ElementsHeight.Value = elementHeight
		command.Parameters.Add(_ElementsHeight)

		Dim _NomC As OleDb.OleDbParameter = New OleDb.OleDbParameter("@NomC", OleDb.OleDbType.Double)
		_NomC.Value = nomC
		command.Parameters.Add(_NomC)

		Dim _Norm As OleDb.OleDbParameter = New OleDb.OleDbParameter("@Norm", OleDb.OleDbType.VarChar)
		_Norm.Value = norm
		command.Parameters.Add(_Norm)

		Return command
	End Function

	''' <summary>
	''' The stored query receives the bar ID through a single parameter.
	''' </summary>
	Private Function getShearReinforcementPartQuery(id As Integer) As OleDb.OleDbCommand
		Dim command As OleDb.OleDbCommand = New OleDb.OleDbCommand("qryTensionBarPartsByID", m_connection)
		command.CommandType = CommandType.StoredProcedure

		Dim _idPara As OleDb.OleDbParameter = New OleDb.OleDbParameter("@ID", OleDb.OleDbType.VarChar)
		_idPara.Value = id
		command.Parameters.Add(_idPara)

		Return command
	End Function

	''' <summary>
	''' Each call fills a new DataSet and returns the table named tblTensionBar. The same table name
	''' is used for bar and part queries alike.
	''' </summary>
	Private Function execute(ByRef command As OleDb.OleDbCommand) As DataTable
		Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(command)
		Dim dataSet As DataSet = New DataSet()
		adapter.Fill(dataSet, "tblTensionBar")
		Return dataSet.Tables("tblTensionBar")
	End Function
End Class

''' <summary>
''' Adds no members of its own; it gives List(Of ITensionBar) the ITensionBarList interface that
''' consumers expect.
''' </summary>
<DebuggerVisualizer("")>
Public Class TensionBarList
	Inherits List(Of ITensionBar)
	Implements ITensionBarList
End Class

Public Class TensionBars
	Implements ITensionBars

	Private _BarList As TensionBarList

	Public Sub New()
		_BarList = New TensionBarList()
	End Sub

	''' <summary>
	''' Returns the live list, so changes made through it show up in this collection.
	''' </summary>
	Public ReadOnly Property BarList() As ITensionBarList Implements ITensionBars.BarList
		Get
			Return _BarList
		End Get
	End Property

	<Obsolete>
	Public Sub Add(ds As Double, l As Double, dx As Double, y As Double, barType As Integer) Implements ITensionBars.Add
		_BarList.Add(New TensionBar(ds, l, dx, y, barType))
	End Sub

	''' <summary>
	''' Unlike the factory, this passes planDeltaY through instead of fixing it at 0.
	''' </summary>
	Public Sub Add(name As String,
					cutOffsetX As Double, cutOffsetY As Double,
					cutStartX As Double, cutStartY As Double,
					planDeltaX As Double, planDeltaY As Double) Implements ITensionBars.Add
		_BarList.Add(New TensionBar(name, cutOffsetX, cutOffsetY, cutStartX, cutStartY, planDeltaX, planDeltaY))
	End Sub
End Class
