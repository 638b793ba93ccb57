' Prints, for each laying section in the current selection, a labelled block of text rows: its
' location, its solution status and the static forces of its sub-sections. Print fetches the
' selection service and filters sections by PrintLayingSectionMode. It then hands each section to
' PrintSubSections, which picks one of the PrintValues overloads, PrintNoValues or
' PrintUndefinedValues by the runtime type of the forces object. All output goes through the
' shared PageFrame, so rows appear in the order the calls are made. ValueTabStop is embedded in
' every value row, and locations are converted from millimetres to the project's main linear unit
' before printing.
Imports System.Drawing
Imports System
Imports FentaVan.Extensions
Imports SellaVia
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts

Public Class LayingSectionStaticForcePrinter
	' Fields
	Private ReadOnly m_serviceProvider As IServiceProvider
	Private ReadOnly m_pageFrame As PageFrame
	''' <summary>
	''' Written as a number into the tab tag that starts every location and value row; it must be
	''' set before Print if the default of 0 is not wanted.
	''' </summary>
	Private _ValueTabStop As Double

	Public Property ValueTabStop As Double
		Get
			Return Me._ValueTabStop
		End Get

		Set(value As Double)
			Me._ValueTabStop = value
		End Set
	End Property

	''' <summary>
	''' Enum fields start at 0, which is PrintAll, so every section prints until the mode is
	''' changed.
	''' </summary>
	Private _PrintLayingSectionMode As EPrintLayingSectionMode

	Public Property PrintLayingSectionMode As EPrintLayingSectionMode
		Get
			Return Me._PrintLayingSectionMode
		End Get

		Set(value As EPrintLayingSectionMode)
			Me._PrintLayingSectionMode = value
		End Set
	End Property

	' Methods
	Public Sub New(serviceProvider As IServiceProvider, pageFrame As PageFrame)
		Me.m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider")

		Me.m_pageFrame = pageFrame.ThrowIfNull("pageFrame")
	End Sub

	Public Sub Print(g As Graphics, Page As Integer)
		' Without a selection service, or with no selection list, Print writes nothing and raises
		' no error.
		Dim srv As IHitSelection = Me.m_serviceProvider.GetService(Of IHitSelection)()
		If srv IsNot Nothing Then

			Dim selectionList As List(Of ILayingSection) = srv.LayingSelectionList
			If selectionList IsNot Nothing Then

				' Only PrintAll and PrintFailed set the flag; any other mode value leaves it False
				' and filters out every section.
				Dim filter As Func(Of ILayingSection, Boolean) = Function(layingSection)
					Dim printLayingSection As Boolean

					Select Case PrintLayingSectionMode
						Case EPrintLayingSectionMode.PrintAll
							printLayingSection = True

						Case EPrintLayingSectionMode.PrintFailed
							printLayingSection = Not layingSection.Status.OK
					End Select

					Return printLayingSection
				End Function

				Dim source As IEnumerable(Of ILayingSection) = selectionList.Where(filter)
				Dim list As List(Of ILayingSection) = (From ls As ILayingSection In source
														Select ls).ToList()

				For z As Integer = 0 To list.Count - 1
					Dim layingSection As ILayingSection = list(z)
					' The letter comes from the section's position in the unfiltered selection,
					' not in the filtered list, so labels keep gaps when sections are skipped:
					' index 2 gives code 67, the third letter, even if it is the first one
					' printed.
					Dim letter As String = ChrW(selectionList.IndexOf(layingSection) + 65)
					Me.m_pageFrame.OutTextRowf(g, String.Format("{0} {1}", My.Resources.SpecificPrintingRes.Layingsection, letter), False)
					Me.PrintLocation(g, Page, layingSection.StartPoint, layingSection.EndPoint)
					' True is passed here so the section's status ends its row, while sub-section
					' status rows are printed with False.
					Me.PrintStatus(g, Page, layingSection.Status, True)
					Me.PrintSubSections(g, Page, layingSection)
				Next
			End If
		End If
	End Sub

	Private Sub PrintSubSections(g As Graphics, Page As Integer, section As ILayingSection)
		Dim printSubSection As Action(Of ISubLayingSection) =
			Sub(failedSubSection)

				Dim printableStaticForces As IStaticForces = failedSubSection.StaticForces
				' A missing forces object is reported as not saved; any type other than the line
				' or point force interfaces is reported as not shown.
				If ReferenceEquals(printableStaticForces, Nothing) Then
					Me.PrintNoValues(g, Page)
				ElseIf TypeOf printableStaticForces Is IHit2StaticForcesLine Then
					Me.PrintValues(g, Page, DirectCast(printableStaticForces, IHit2StaticForcesLine))
				ElseIf TypeOf printableStaticForces Is IHit2StaticForcesPoint Then
					Me.PrintValues(g, Page, DirectCast(printableStaticForces, IHit2StaticForcesPoint))
				Else
					Me.PrintUndefinedValues(g, Page)
				End If
				' Ends the row after every forces block, so the next section or sub-section begins
				' on a fresh row.
				Me.m_pageFrame.OutTextRow(False)
			End Sub

		' A single sub-section prints only its forces, with no sub-section heading, location or
		' status, and an empty list prints nothing.
		If (section.SubLayingSectionList.Count = 1) Then
			printSubSection.Invoke(section.SubLayingSectionList(0))
		ElseIf (section.SubLayingSectionList.Count > 1) Then

			Dim filter As Func(Of ISubLayingSection, Boolean) = Function(subLayingSection)

																	Dim printLayingSection As Boolean

																	Select Case PrintLayingSectionMode
																		Case EPrintLayingSectionMode.PrintAll
																			printLayingSection = True

																		Case EPrintLayingSectionMode.PrintFailed
																			printLayingSection = Not subLayingSection.Status.OK
																	End Select

																	Return printLayingSection
																End Function

			' Skip(1) leaves the first sub-section out; because the label index comes from IndexOf
			' on the full list, the printed numbers start at 1.
			Dim source As IEnumerable(Of ISubLayingSection) = section.SubLayingSectionList.
				Skip(1).
				Where(filter)
			Dim list As List(Of ISubLayingSection) = (From ls As ISubLayingSection In source
													  Select ls).ToList()

			For z As Integer = 0 To list.Count - 1
				Dim subLayingSection As ISubLayingSection = list(z)
				Dim subSectionIndex As Integer = section.SubLayingSectionList.IndexOf(subLayingSection)
				Me.m_pageFrame.OutTextRow(g, String.Format("{0} {1}", My.Resources.PagePrintingResultsRes.SubLayingSection, subSectionIndex), False)
				Me.PrintLocation(g, Page, section, subLayingSection)
				Me.PrintStatus(g, Page, subLayingSection.Status, False)
				printSubSection.Invoke(subLayingSection)
			Next
		End If
	End Sub

	Private Sub PrintNoValues(g As Graphics, Page As Integer)
		Me.m_pageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>{1}", Me.ValueTabStop, My.Resources.PagePrintingResultsRes.StaticForcesNotSaved))
	End Sub

	Private Sub PrintValues(g As Graphics, Page As Integer, staticForces As IHit2StaticForcesLine)
		' Line forces are always shown with moments in kNm/m and loads in kN/m.
		Me.PrintValues(g, Page, staticForces, Lineload.kN_m, LineMoment.kNm_m)
	End Sub

	Private Sub PrintValues(g As Graphics, Page As Integer, staticForces As IHit2StaticForcesLine, loadUnit As MeasurementUnit(Of Lineload), momentUnit As MeasurementUnit(Of LineMoment))
		' Each value is converted to the given unit and rounded to two decimals, e.g. a minimum of
		' 12.345 prints as 12.35, followed by the maximum after a slash.
		Me.m_pageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>M</BOT/min/>/M</BOT/max/> [{3}] = {1} / {2}", New Object() {
			Me.ValueTabStop, staticForces.minM.Value(momentUnit).ToString("0.00"), staticForces.maxM.Value(momentUnit).ToString("0.00"), momentUnit.Symbol
		}))
		Me.m_pageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>V</BOT/min/>/V</BOT/max/> [{3}] = {1} / {2}", New Object() {
			Me.ValueTabStop, staticForces.minV.Value(loadUnit).ToString("0.00"), staticForces.maxV.Value(loadUnit).ToString("0.00"), loadUnit.Symbol
		}))
	End Sub

	Private Sub PrintValues(g As Graphics, Page As Integer, staticForces As IHit2StaticForcesPoint)
		' Point forces are always shown with moments in kNm and loads in kN.
		Me.PrintValues(g, Page, staticForces, Pointload.kN, PointMoment.kNm)
	End Sub

	Private Sub PrintValues(g As Graphics, Page As Integer, staticForces As IHit2StaticForcesPoint, loadUnit As MeasurementUnit(Of Pointload), momentUnit As MeasurementUnit(Of PointMoment))
		Me.m_pageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>M</BOT/min/>/M</BOT/max/> [{3}] = {1} / {2}", New Object() {
			Me.ValueTabStop, staticForces.minM.Value(momentUnit).ToString("0.00"), staticForces.maxM.Value(momentUnit).ToString("0.00"), momentUnit.Symbol
		}))
		Me.m_pageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>V</BOT/min/>/V</BOT/max/> [{3}] = {1} / {2}", New Object() {
			Me.ValueTabStop, staticForces.minV.Value(loadUnit).ToString("0.00"), staticForces.maxV.Value(loadUnit).ToString("0.00"), loadUnit.Symbol
		}))
	End Sub

	Private Sub PrintUndefinedValues(g As Graphics, Page As Integer)
		Me.m_pageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>{1}", Me.ValueTabStop, My.Resources.PagePrintingResultsRes.StaticForcesNotShown))
	End Sub

	Private Sub PrintStatus(g As Graphics, Page As Integer, status As ISelectionStatus, Optional crLf As Boolean = False)
		Dim state As String = My.Resources.PagePrintingResultsRes.NoSolution
		' Any status that is not OK, including a failed one, prints the no-solution text.
		If status.OK Then
			state = My.Resources.PagePrintingResultsRes.SolutionExists
		End If
		Me.m_pageFrame.OutTextRowf(g, String.Format("({0})", state), crLf)
	End Sub

	Private Sub PrintLocation(g As Graphics, Page As Integer, startPoint As PointF, endPoint As PointF)
		Me.m_pageFrame.OutTextRowf(g, String.Format("</tab[{0}]/></ITA/{1}/>", Me.ValueTabStop, Me.getLocationString(startPoint, endPoint)))
	End Sub

	Private Sub PrintLocation(g As Graphics, Page As Integer, section As ILayingSection, subSection As ISubLayingSection)
		Dim startPoint As PointF = section.StartPoint
		Dim endPoint As PointF = section.EndPoint
		' Offsets the section's start along its direction by xStart and places the end at the
		' section start plus xEnd: with start X = 100, xStart = 200 and xEnd = 500, the printed
		' range is 300 to 600. The other coordinate of each point keeps the section's own value.
		' An unknown direction prints the whole section.
		Select Case section.Direction.ToLower()
			Case "x"
				startPoint.X += CSng(subSection.xStart)
				endPoint.X = section.StartPoint.X + CSng(subSection.xEnd)

			Case "y"
				startPoint.Y += CSng(subSection.xStart)
				endPoint.Y = section.StartPoint.Y + CSng(subSection.xEnd)

			' Along -y both offsets are subtracted, so start Y = 1000 with xStart = 200 and xEnd =
			' 500 gives 800 and 500.
			Case "-y"
				startPoint.Y -= CSng(subSection.xStart)
				endPoint.Y = section.StartPoint.Y - CSng(subSection.xEnd)
		End Select
		Me.PrintLocation(g, Page, startPoint, endPoint)
	End Sub

	Private Function getLocationString(startPoint As PointF, endPoint As PointF) As String
		' The unit is looked up from the service on every call, so the output follows the current
		' main linear unit; the service must implement IHitMeasurementService or the cast throws.
		Dim measurementConversion As Func(Of Single, Double) = Function(value As Single)
			Dim defaultLinearUnit As MeasurementUnit(Of Linear) = DirectCast(m_serviceProvider.GetService(Of SellaVia.Common.IMeasureUnitService)(), IHitMeasurementService).MainLinearUnit
			Return SellaVia.Measurement.MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(value, Linear.mm, defaultLinearUnit)
		End Function

		' The braces are passed as arguments because literal braces in a format string would be
		' read as placeholders. The result has the form "start = {x;y} end = {x;y}", with both
		' labels taken from resources.
		Return String.Format("{6} = {4}{0};{1}{5} {7} = {4}{2};{3}{5}", New Object() {measurementConversion.Invoke(startPoint.X), measurementConversion.Invoke(startPoint.Y), measurementConversion.Invoke(endPoint.X), measurementConversion.Invoke(endPoint.Y), "{", "}", My.Resources.PagePrintingResultsRes.StartPoint, My.Resources.PagePrintingResultsRes.EndPoint})
	End Function


	Public Enum EPrintLayingSectionMode
		PrintAll
		PrintFailed
	End Enum


End Class
