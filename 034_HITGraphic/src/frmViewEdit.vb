' Hosts a 2D drawing view that gets its selection, visibility, measurement and language services
' from the provider passed to the constructor. Toolbar buttons toggle flags on the visibility
' controller, and its PropertyChanged event copies those flags back into the button check states.
' The unit status label and its context menu work with the measurement controller in the same way.
' Mouse-over notifications from the picture's viewport set the cursor, the tooltip and the hovered
' element, and a later left click opens that element in a value editor. Handlers attached in the
' constructor are detached when the form is disposed.
Imports SellaVia
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts
Imports FentaVan.Extensions
Imports SellaVia.Common

Public Class frmViewEdit
	Inherits ViewGraphic.frmViewEdit2D
	Implements IMouseOverObserver
	''' <summary>
	''' Holds the laying selections that GetElement searches to map a hovered object's tag back to
	''' an element.
	''' </summary>
	Private HitSelection As IHitSelection
	''' <summary>
	''' Composite window reused across clicks, and replaced when displaying it throws.
	''' </summary>
	Private wComposite As CompositeView
	Private WithEvents VisibilityController As Hit2DGraphicController
	Private MeasurementController As Hit2DMeasurementController

	''' <summary>
	''' Axis indicator drawn onto ViewBox on each paint by paint_koordinatsyst.
	''' </summary>
	Private Koordsyst As CoordinateSystem = New CoordinateSystem(New Point(10, 0), New Point(60, 60), 2, "y", "x")
	Private ReadOnly m_serviceContainer As IServiceProvider
	Private m_LanguageService As ILanguageService
	''' <summary>
	''' Element under the mouse, set by MouseOverChanged and used by ViewBox_MouseClick; it is
	''' cleared when the pointer is over no object.
	''' </summary>
	Private selectedElement As ISelectableHitElement = Nothing


	''' <summary>
	'''   Sets, or gets the Picture property and registers or unregisters the view as observer.
	''' </summary>
	Public Property Picture As vp_Picture
		Get
			Return MyBase.Picture
		End Get

		Set(value As vp_Picture)
			' Assigning the same picture again returns early, so the view is not attached to the
			' viewport twice.
			If Equals(MyBase.Picture, value) Then Exit Property

			' Detaches from the old viewport first so it stops sending mouse-over notifications to
			' this view.
			If MyBase.Picture IsNot Nothing Then
				MyBase.Picture.Viewport.Detach(Me)
			End If
			MyBase.Picture = value
			MyBase.Picture.Viewport.Attach(Me)
			' Routes the context menu's file name request to GetFileName.
			Me.Picture.contextMenuProvider.GetFileName = AddressOf Me.GetFileName
		End Set
	End Property

	''' <summary>
	''' Handles three cases. With nothing under the mouse, it clears the tooltip, the hand cursor
	''' and the hovered element. An editable object shows the hand cursor and, if it is a bearing
	''' dimension line with errors, its error text. Any other object is looked up by its tag, and
	''' the element type is shown as the tooltip.
	''' </summary>
	Public Sub MouseOverChanged(sender As Object, e As MouseOverEventArgs) Implements IMouseOverObserver.MouseOverChanged
		If e.MouseOverObject Is Nothing Then
			ToolTip1.SetToolTip(ViewBox, Nothing)
			If ViewBox.Cursor = Cursors.Hand Then
				ViewBox.Cursor = Cursors.Default
			End If
			selectedElement = Nothing
		ElseIf TypeOf e.MouseOverObject Is IEditable Then
			ViewBox.Cursor = Cursors.Hand

			' TryCast gives Nothing for editables that are not bearing dimension lines, and
			' TryShowBearingToolTip ignores Nothing.
			TryShowBearingToolTip(TryCast(e.MouseOverObject, BearingDimensionLine))
		Else
			Dim element = GetElement(e.MouseOverObject.Tag)
			If element IsNot Nothing Then
				ToolTip1.SetToolTip(ViewBox, element.Element.Type)
			End If
			' Stored even when the lookup fails, so an unmatched tag leaves no element for a click
			' to edit.
			selectedElement = element
		End If
	End Sub

	Public Sub New(serviceContainer As IServiceProvider)
		' Fails at once on a missing provider, because every service below is resolved through it.
		m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

		' Windows Form-Designer-Unterstützung ist für diesen Aufruf erforderlich.
		InitializeComponent()
		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu

		Me.HitSelection = m_serviceContainer.GetService(Of IHitSelection)
		VisibilityController = m_serviceContainer.GetService(Of Hit2DGraphicController)
		MeasurementController = m_serviceContainer.GetService(Of Hit2DMeasurementController)
		' Handlers are attached by hand so that frmViewEdit_Disposed can detach the same methods
		' again.
		AddHandler VisibilityController.PropertyChanged, New System.ComponentModel.PropertyChangedEventHandler(AddressOf Me.VisibilityController_PropertyChanged)
		AddHandler MeasurementController.PropertyChanged, New System.ComponentModel.PropertyChangedEventHandler(AddressOf GraphicMeasurement_PropertyChanged)

		m_LanguageService = m_serviceContainer.GetService(Of ILanguageService)()
		' The language service is optional; without it, captions are not refreshed when the
		' culture changes.
		If m_LanguageService IsNot Nothing Then AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
	End Sub

	Private Sub CompositeToolStripButton_Click(sender As Object, e As EventArgs) Handles CompositeToolStripButton.Click
		If wComposite Is Nothing Then wComposite = New CompositeView()
		' If the cached window fails to display, a new CompositeView is built and Display is tried
		' once more; a second failure propagates.
		Try
			wComposite.Display(m_serviceContainer.GetService(Of GeoGraphic).Picture)
		Catch ex As Exception
			wComposite = New CompositeView()
			wComposite.Display(m_serviceContainer.GetService(Of GeoGraphic).Picture)
		End Try

		wComposite.Activate()
	End Sub

	Private Sub frmViewEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		Me.AutoFocus = False

		'You have to double code because loading move up and down some toolstrip maybe
		Me.Controls.Remove(VisibilityToolStrip)
		' Both strips are removed and added back below, so they are placed after the strips
		' already in the top panel.
		Me.Controls.Remove(ToolsToolStrip)

		' Finds the furthest right edge and the lowest top among the panel's strips. For example,
		' strips at Left 0/Width 200 and Left 200/Width 150 give X = 350.
		Dim nextLocation As Point = New Point(0, 0)
		For Each cont As Control In ToolStripContainer1.TopToolStripPanel.Controls
			If TypeOf cont Is ToolStrip Then
				If cont.Left + cont.Width > nextLocation.X Then nextLocation.X = cont.Left + cont.Width
				If cont.Top > nextLocation.Y Then nextLocation.Y = cont.Top
			End If
		Next

		' Hides TopMostToolStripButton together with the item just before it in the main strip.
		For i = 0 To MainToolStrip.Items.Count - 1
			If MainToolStrip.Items(i).Name = "TopMostToolStripButton" Then
				MainToolStrip.Items(i - 1).Visible = False
				MainToolStrip.Items(i).Visible = False
				Exit For
			End If
		Next

		Me.VisibilityToolStrip.Left = nextLocation.X
		Me.VisibilityToolStrip.Top = nextLocation.Y
		ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.VisibilityToolStrip)
		' ToolsToolStrip goes on the same row, directly after VisibilityToolStrip, and starts
		' hidden.
		nextLocation.X = nextLocation.X + Me.VisibilityToolStrip.Width


		Me.ToolsToolStrip.Location = nextLocation
		ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolsToolStrip)
		ToolsToolStrip.Visible = False


		' Sets the initial check states; later changes arrive through
		' VisibilityController_PropertyChanged.
		SetHit2DVisibilityButtons()


		ToolStripStatusLabel1.Text = MeasurementController.LinearUnit.Symbol
		AddHandler ToolStripStatusLabel1.MouseDown, New MouseEventHandler(AddressOf Me.ToolStripStatusLabel1_MouseDown)
		AddHandler ViewBox.Paint, New System.Windows.Forms.PaintEventHandler(AddressOf Me.paint_koordinatsyst)
		TopMostToolStripButton.Visible = False
		ToolStripSeparator3.Visible = False
	End Sub

	Private Sub VisibilityController_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
		SetHit2DVisibilityButtons()
	End Sub

	Private Sub SetHit2DVisibilityButtons()
		PlanToolStripButton.Checked = VisibilityController.PlanVisibility
		LayingSectionToolStripButton.Checked = VisibilityController.LayingSectionVisibility
		DetailGraphicToolStripButton.Checked = VisibilityController.DetailGraphicVisibility
		CutToolStripButton.Checked = VisibilityController.CutVisibility
		BearingToolStripButton.Checked = VisibilityController.BearingSituationVisibility
		DetailToolStripButton.Checked = VisibilityController.ElementDetailsVisibility
		LegendToolStripButton.Checked = VisibilityController.LegendDetailsVisibility
	End Sub

	Private Sub frmViewEdit_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
		' A new delegate for the same method and target compares equal, so this removes the
		' handler added in the constructor.
		RemoveHandler VisibilityController.PropertyChanged, New System.ComponentModel.PropertyChangedEventHandler(AddressOf Me.VisibilityController_PropertyChanged)
		RemoveHandler MeasurementController.PropertyChanged, New System.ComponentModel.PropertyChangedEventHandler(AddressOf GraphicMeasurement_PropertyChanged)
		If m_LanguageService IsNot Nothing Then RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
	End Sub

	''' <summary>
	''' Only flips the controller flag; the button check state follows through the PropertyChanged
	''' handler.
	''' </summary>
	Private Sub VisibilityToolStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles VisibilityToolStrip.ItemClicked
		If e.ClickedItem Is PlanToolStripButton Then
			VisibilityController.PlanVisibility = Not VisibilityController.PlanVisibility
		ElseIf e.ClickedItem Is LayingSectionToolStripButton Then
			VisibilityController.LayingSectionVisibility = Not VisibilityController.LayingSectionVisibility
		ElseIf e.ClickedItem Is DetailGraphicToolStripButton Then
			VisibilityController.DetailGraphicVisibility = Not VisibilityController.DetailGraphicVisibility
		ElseIf e.ClickedItem Is CutToolStripButton Then
			VisibilityController.CutVisibility = Not VisibilityController.CutVisibility
		ElseIf e.ClickedItem Is BearingToolStripButton Then
			VisibilityController.BearingSituationVisibility = Not VisibilityController.BearingSituationVisibility
		ElseIf e.ClickedItem Is DetailToolStripButton Then
			VisibilityController.ElementDetailsVisibility = Not VisibilityController.ElementDetailsVisibility
		ElseIf e.ClickedItem Is LegendToolStripButton Then
			VisibilityController.LegendDetailsVisibility = Not VisibilityController.LegendDetailsVisibility
		End If
	End Sub

	Private Sub ToolStripStatusLabel1_MouseDown(sender As Object, e As MouseEventArgs)
		If e.Button = MouseButtons.Right Then
			' Adds the label bounds to the click offset to get a point in StatusStrip1
			' coordinates.
			MeasureContextMenuStrip.Show(StatusStrip1, New Point(ToolStripStatusLabel1.Bounds.X + e.X, ToolStripStatusLabel1.Bounds.Y + e.Y))
		End If
	End Sub

	Private Sub MeasureContextMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MeasureContextMenuStrip.Opening
		Dim sMUnits() As String = Nothing
		Dim items As Integer

		' The menu is rebuilt on each opening from the available linear unit symbols, and the
		' current unit's entry is checked.
		sMUnits = MeasurementUnit(Of Linear).GetUnitSymbols()
		MeasureContextMenuStrip.Items.Clear()

		For items = 0 To sMUnits.GetUpperBound(0)
			MeasureContextMenuStrip.Items.Add(New ToolStripMenuItem(sMUnits(items), Nothing, New EventHandler(AddressOf MeasureToolStripMenuItem_Click)))
			CType(MeasureContextMenuStrip.Items(items), ToolStripMenuItem).Checked = sMUnits(items) = MeasurementController.LinearUnit.Symbol
		Next
	End Sub

	''' <summary>
	''' Finds the unit whose symbol equals the clicked item's text; every match is assigned, so with
	''' duplicate symbols the last one wins.
	''' </summary>
	Private Sub MeasureToolStripMenuItem_Click(sender As Object, e As EventArgs)
		Dim sMUnits() As MeasurementUnit = Nothing
		Dim items As Integer
		Dim sUnit = CType(sender, ToolStripMenuItem).Text

		sMUnits = MeasurementUnit(Of Linear).GetUnits()

		For items = 0 To sMUnits.GetUpperBound(0)
			If sMUnits(items).Symbol = sUnit Then
				MeasurementController.LinearUnit = sMUnits(items)
			End If
		Next
	End Sub

	Private Sub GraphicMeasurement_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
		' Marshals the label update onto the UI thread when the event arrives from another thread.
		If InvokeRequired Then
			Invoke(New MethodInvoker(Sub()
				ToolStripStatusLabel1.Text = MeasurementController.LinearUnit.Symbol
			End Sub))
		Else
			ToolStripStatusLabel1.Text = MeasurementController.LinearUnit.Symbol
		End If
	End Sub

	Private Sub paint_koordinatsyst(sender As Object, e As PaintEventArgs)

		Koordsyst.Draw(e.Graphics)
	End Sub


	''' <summary>
	''' Matches by GetHashCode against the hovered object's Tag. The first element with that hash
	''' across all laying selections wins, and Nothing is returned when the list is missing or
	''' nothing matches.
	''' </summary>
	Private Function GetElement(hashCode As Integer) As ISelectableHitElement
		Dim result As ISelectableHitElement
		If HitSelection.LayingSelectionList Is Nothing Then
			Return Nothing
		End If
		For i = 0 To HitSelection.LayingSelectionList.Count - 1
			Dim elementList = HitSelection.LayingSelectionList(i).ElementList
			For j = 0 To elementList.Count - 1
				If elementList(j).GetHashCode = hashCode Then
					result = elementList(j)
					' Leaves both loops at the first match.
					GoTo ranOk
				End If
			Next
		Next
		Return Nothing
ranOk:
		Return result
	End Function

	Protected Overrides Function GetFileName() As String
		Dim viewController = m_serviceContainer.GetService(Of IViewController)
		If viewController IsNot Nothing Then
			' The view controller's model is cast to HitPosition, and its Position value is put
			' into the name, e.g. "Position 12".
			Dim position = CType(viewController.Model, HitPosition)
			Return $"Position {position.Position}"
		Else
			Return "Position"
		End If
	End Function

	Public Sub TryShowBearingToolTip(ByVal bearing As BearingDimensionLine)
		' Only bearings with errors change the tooltip; otherwise the current tooltip stays as it
		' is.
		If bearing Is Nothing OrElse bearing.HasErrors = False Then Return
		ToolTip1.SetToolTip(ViewBox, bearing.GetErrorMessage(MeasurementController.LinearUnit))
	End Sub

	Private Sub CultureChanged(sender As Object, e As EventArgs)
		' Text is looked up in this form's resources first, then in the base form's, because
		' buttons may be declared in either form.
		Dim manager = New System.ComponentModel.ComponentResourceManager(Me.GetType())
		Dim baseManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewGraphic.frmViewEdit2D))
		Dim updateToolTipAction As Action(Of ToolStripButton) = Sub(button)

																	Dim value = manager.GetString($"{button.Name}.ToolTipText")
																	If String.IsNullOrEmpty(value) Then
																		value = baseManager.GetString($"{button.Name}.ToolTipText")
																	End If
																	button.ToolTipText = value

																End Sub
		Dim updateTextActions As Action(Of ToolStripButton) = Sub(button)
																  Dim value = manager.GetString($"{button.Name}.Text")
																  If String.IsNullOrEmpty(value) Then
																	  value = baseManager.GetString($"{button.Name}.Text")
																  End If
																  button.Text = value
															  End Sub
		Dim toolStripList As New List(Of ToolStrip)
		toolStripList.Add(Me.VisibilityToolStrip)
		toolStripList.Add(Me.ToolsToolStrip)
		toolStripList.Add(MainToolStrip)
		' Only ToolStripButton items are refreshed; separators and other item types keep their
		' text.
		For Each currentToolStrip In toolStripList
			For Each item In currentToolStrip.Items
				If TypeOf item Is ToolStripButton Then
					Dim button = CType(item, ToolStripButton)
					updateTextActions.Invoke(button)
					updateToolTipAction.Invoke(button)
				End If

			Next
		Next
	End Sub

	Private Sub ViewBox_MouseClick(sender As Object, e As MouseEventArgs) Handles ViewBox.MouseClick
		' A left click edits the element hovered last, and the editor is placed at the click point
		' in screen coordinates.
		If e.Button = MouseButtons.Left And selectedElement IsNot Nothing Then
			Dim window = New frmEditValue()
			window.Display(ViewBox, ViewBox.PointToScreen(e.Location), selectedElement)
		End If

	End Sub
End Class
