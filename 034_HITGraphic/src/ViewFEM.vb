' A 3D edit view for finite-element results, pulling its reaction, measurement and visibility
' controllers from the service container passed to the constructor. Toolbar clicks write choices
' into those controllers, such as reaction kind, load case or combination, representation, extreme
' value and element visibility. Refresh methods then read the controllers back to set button
' checks, the number combo box, the info label and the unit symbol in the status strip.
' RefreshButtonState must run before RefreshListBox, and before RefreshInfoText whenever
' work-strip enablement changes. A right-click menu on the unit symbol writes the chosen unit back
' into the measurement controller by reflection. Every handler attached in the constructor is
' detached again on Disposed.
Imports SellaVia.ViewGraphic
Imports System.ComponentModel
Imports SellaVia.Data
Imports SellaVia.Measurement
Imports System.Reflection
Imports HIT.Project
Imports FentaVan.Extensions

Public Class ViewFEM
    Inherits frmViewEdit3D

    Private locDockControl As Control = Nothing

    ''' <summary>
    ''' Composite view window, created on first use and reused by later clicks; it is replaced when
    ''' Display throws.
    ''' </summary>
    Private wComposite As SellaVia.CompositeView

    ''' <summary>
    ''' Modeless support reaction window, kept between clicks and rebuilt when showing the existing
    ''' instance throws.
    ''' </summary>
    Private SupportReactionWindow As SupportReaction = Nothing
    ''' <summary>
    ''' Created here and docked at the top of the content panel in Load; only RefreshInfoText writes
    ''' its text.
    ''' </summary>
    Private _InfoLabel As New Label
    ''' <summary>
    ''' Holds the current reaction, selection, representation, extreme value and indices; the
    ''' toolbar writes them and the refresh methods read them back.
    ''' </summary>
    Private _ReactionAdapter As FemReactionController
    ''' <summary>
    ''' Selection type the number combo box was last filled for; Nothing until the first fill, which
    ''' forces a full rebuild the first time RefreshListBox finds the combo box available.
    ''' </summary>
    Private OldReactionAdapterSelection As FemReactionController.SelectionType? = Nothing

    ''' <summary>
    ''' Holds one unit per quantity (point load, point moment, line load, line moment, deformation)
    ''' and the UnitVisible flag.
    ''' </summary>
    Private GraphicMeasurement As FemMeasurementController
    ''' <summary>
    ''' Set together with the PropertyInfo below by RefreshInfoText, pairing the unit shown in the
    ''' status label with the GraphicMeasurement property it came from, so that a unit picked from
    ''' the menu can be written back to that same property.
    ''' </summary>
    Private CurrentMeasurementUnit As MeasurementUnit = Nothing
    Private CurrentMeasurementUnitPropertyInfo As PropertyInfo = Nothing
    ''' <summary>
    ''' Source of the element and node visibility flags mirrored by RefreshVisibilityButtonState.
    ''' </summary>
    Private _FEMVisibilityAdapter As FemVisibilityController

    ' Services
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Optional service; culture handling is wired only when it is registered.
    ''' </summary>
    Private m_LanguageService As HIT.Contract.ILanguageService

    ''' <summary>
    ''' The three controllers are resolved and subscribed to without a null check, so all three must
    ''' be registered in the container before the form is built.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider)

        m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        GraphicMeasurement = m_serviceContainer.GetService(Of FemMeasurementController)()
        _FEMVisibilityAdapter = m_serviceContainer.GetService(Of FemVisibilityController)()

        ' Add any initialization after the InitializeComponent() call.
        _ReactionAdapter = serviceContainer.GetService(Of FemReactionController)()
        ' Each subscription is matched by a RemoveHandler in ViewFEM_Disposed, so controllers that
        ' outlive the form stop calling into it.
        AddHandler _ReactionAdapter.PropertyChanged, AddressOf ReactionAdapter_PropertyChanged
        AddHandler GraphicMeasurement.PropertyChanged, AddressOf GraphicMeasurement_PropertyChanged
        AddHandler _FEMVisibilityAdapter.PropertyChanged, AddressOf FEMVisibilityAdapter_PropertyChanged

        ' Localized Texts
        m_LanguageService = m_serviceContainer.GetService(Of HIT.Contract.ILanguageService)
        ' The same null check guards the RemoveHandler in ViewFEM_Disposed, keeping subscribe and
        ' unsubscribe symmetric.
        If m_LanguageService IsNot Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub

    ''' <summary>
    ''' Detaches exactly the handlers the constructor attached, in the same conditions.
    ''' </summary>
    Private Sub ViewFEM_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler _ReactionAdapter.PropertyChanged, AddressOf ReactionAdapter_PropertyChanged
        RemoveHandler GraphicMeasurement.PropertyChanged, AddressOf GraphicMeasurement_PropertyChanged
        RemoveHandler _FEMVisibilityAdapter.PropertyChanged, AddressOf FEMVisibilityAdapter_PropertyChanged
        If m_LanguageService IsNot Nothing Then
            RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub

    ''' <summary>
    ''' Shadows the base property so that every newly assigned picture gets this form's GetFileName
    ''' as its context menu file name source; assigning the same instance again is a no-op by
    ''' reference comparison.
    ''' </summary>
    Public Overloads Property Picture As vp_Picture
        Get
            Return MyBase.Picture
        End Get
        Set(value As vp_Picture)
            If MyBase.Picture IsNot value Then
                MyBase.Picture = value
                MyBase.Picture.ContextMenuProvider.GetFileName = AddressOf GetFileName
            End If
        End Set
    End Property

    Private Sub ViewFEM_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The six strips are taken off the form and re-parented into the tool strip container:
        ' debug and work strips on top, main strip on the left, model and move strips on the
        ' right.
        Me.Controls.Remove(WorkToolStrip)
        Me.Controls.Remove(WorkToolStrip2)
        Me.Controls.Remove(DebugToolStrip)
        Me.Controls.Remove(MainToolStrip)
        Me.Controls.Remove(ModeltoolStrip)
        Me.Controls.Remove(MoveDriveToolStrip)

        ToolStripContainer1.TopToolStripPanel.Controls.Add(DebugToolStrip)
        ToolStripContainer1.TopToolStripPanel.Controls.Add(WorkToolStrip2)
        ToolStripContainer1.TopToolStripPanel.Controls.Add(WorkToolStrip)

        ' Hidden here, but its buttons are still relabelled in CultureChanged.
        DebugToolStrip.Visible = False

        ToolStripContainer1.LeftToolStripPanel.Controls.Add(MainToolStrip)
        ToolStripContainer1.RightToolStripPanel.Controls.Add(ModeltoolStrip)
        ToolStripContainer1.RightToolStripPanel.Controls.Add(MoveDriveToolStrip)

        ' Hides the first item named TopMostToolStripButton together with the item directly before
        ' it; when no item has that name nothing is hidden.
        For i As Integer = 0 To MainToolStrip.Items.Count - 1
            If MainToolStrip.Items(i).Name = "TopMostToolStripButton" Then
                MainToolStrip.Items(i - 1).Visible = False
                MainToolStrip.Items(i).Visible = False
                Exit For
            End If
        Next

        ' Infolabel aufbauen
        ToolStripContainer1.ContentPanel.Controls.Add(_InfoLabel)
        ' Docking at the top makes the label span the content panel above the graphic.
        _InfoLabel.Dock = DockStyle.Top
        _InfoLabel.ForeColor = Color.White
        _InfoLabel.BackColor = Color.SteelBlue
        _InfoLabel.BorderStyle = BorderStyle.Fixed3D
        _InfoLabel.Text = String.Empty
        _InfoLabel.TextAlign = ContentAlignment.MiddleLeft
        _InfoLabel.Font = New Font(_InfoLabel.Font, FontStyle.Bold)

        ' RefreshButtonState sets the Available values RefreshListBox depends on, so it comes
        ' first.
        RefreshButtonState()
        RefreshListBox()
        RefreshInfoText()
        RefreshVisibilityButtonState()

        ' Attached in code rather than through Handles; the handler only reacts to right clicks.
        AddHandler ToolStripStatusLabel1.MouseDown, AddressOf ToolStripStatusLabel1_MouseDown
    End Sub

    ''' <summary>
    ''' If Display on the kept instance throws for any reason, a fresh CompositeView replaces it and
    ''' Display is tried once more; a second failure propagates out of the click handler.
    ''' </summary>
    Private Sub CompositeToolStripButton_Click(sender As Object, e As EventArgs) Handles CompositeToolStripButton.Click
        If wComposite Is Nothing Then wComposite = New SellaVia.CompositeView

        Try
            wComposite.Display(m_serviceContainer.GetService(Of FEMGraphic).Picture)
        Catch ex As Exception
            wComposite = New SellaVia.CompositeView
            wComposite.Display(m_serviceContainer.GetService(Of FEMGraphic).Picture)
        End Try

        ' Brings the window to the front when it was already open behind other windows.
        wComposite.Activate()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles BearingToolStripButton.Click
        ' Modal dialog; Using disposes it once ShowDialog returns.
        Using w_Window As New SellaVia.FEM.Windows.frmBearing()
            w_Window.ShowDialog()
        End Using
    End Sub

    Private Sub DeformationToolStripButton_Click(sender As Object, e As EventArgs) Handles DeformationDebugToolStripButton.Click
        Using w_Window As New SellaVia.FEM.Windows.frmDeformation()
            w_Window.ShowDialog()
        End Using
    End Sub

    Private Sub ConditionOfEquilibriumToolStripButton_Click(sender As Object, e As EventArgs) Handles ConditionOfEquilibriumDebugToolStripButton.Click
        Using w_Window As New SellaVia.FEM.Windows.frmConditionOfEquilibrium()
            w_Window.ShowDialog()
        End Using
    End Sub

    Private Sub SupportReactionToolStripButton_Click(sender As Object, e As EventArgs) Handles SupportReactionToolStripButton.Click

        ' Built from the FEMGraphic service's own ReactionAdapter rather than this form's
        ' _ReactionAdapter field.
        If SupportReactionWindow Is Nothing Then SupportReactionWindow = New SupportReaction(m_serviceContainer.GetService(Of FEMGraphic).ReactionAdapter)

        Try
            ' Shown modeless with this form as owner; a throw, for example from a previously
            ' disposed instance, leads to one rebuild and retry.
            SupportReactionWindow.Show(Me)
        Catch ex As Exception
            SupportReactionWindow = New SupportReaction(m_serviceContainer.GetService(Of FEMGraphic).ReactionAdapter)
            SupportReactionWindow.Show(Me)
        End Try

        SupportReactionWindow.Activate()
    End Sub

    Private Sub FemSettingToolStripButton_Click(sender As Object, e As EventArgs) Handles FemSettingToolStripButton.Click
        ' The settings dialog edits the slab of the FEMGraphic service; Using disposes it after
        ' Display.
        Using w_Window As New FEMGraphicSettings()
            Call w_Window.Display(m_serviceContainer.GetService(Of FEMGraphic).Slab)
        End Using
    End Sub

    ''' <summary>
    ''' Opens the same dialog as the debug-strip equilibrium button.
    ''' </summary>
    Private Sub ConditionEquilibriumToolStripButton_Click(sender As Object, e As EventArgs) Handles ConditionOfEquilibriumToolStripButton.Click
        Using w_Window As New SellaVia.FEM.Windows.frmConditionOfEquilibrium()
            w_Window.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Takes the part of the property name after the first dot, e.g. "Reaction.Clear" gives
    ''' "Clear"; a name without a dot gives IndexOf -1 and so the whole name. Both work strips are
    ''' disabled only for "Clear" and re-enabled for any other name, and this must happen before
    ''' RefreshInfoText, which reads WorkToolStrip.Enabled.
    ''' </summary>
    Private Sub ReactionAdapter_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)

        Dim w_Text As String

        w_Text = e.PropertyName.Substring(e.PropertyName.IndexOf(".") + 1)
        WorkToolStrip.Enabled = w_Text <> "Clear"
        WorkToolStrip2.Enabled = w_Text <> "Clear"

        RefreshButtonState()
        RefreshListBox()
        RefreshInfoText()
    End Sub

    ''' <summary>
    ''' One handler for the three reaction buttons; the sender decides which ReactionType is
    ''' written, and the checks are refreshed immediately.
    ''' </summary>
    Private Sub VzToolStripButton_Click(sender As Object, e As EventArgs) Handles VzToolStripButton.Click, MToolStripButton.Click, DeformationToolStripButton.Click
        If sender Is VzToolStripButton Then
            _ReactionAdapter.Reaction = FemReactionController.ReactionType.Vz
        ElseIf sender Is MToolStripButton Then
            _ReactionAdapter.Reaction = FemReactionController.ReactionType.M
        ElseIf sender Is DeformationToolStripButton Then
            _ReactionAdapter.Reaction = FemReactionController.ReactionType.fz
        End If
        RefreshButtonState()
    End Sub

    ''' <summary>
    ''' Builds the info text from reaction, selection and representation, and picks the unit shown
    ''' in the status strip. For example Vz, LoadCases with LoadCaseIndex 2 and NodeLoad gives the
    ''' vertical force text, then the load case text with 3, then the nodal load text, joined by ",
    ''' ".
    ''' </summary>
    Private Sub RefreshInfoText()

        Dim w_Text As String = String.Empty

        ' With the work strips disabled after a "Clear", both labels are emptied and the current
        ' unit is left as it was.
        If Not WorkToolStrip.Enabled Then
            _InfoLabel.Text = String.Empty
            ToolStripStatusLabel1.Text = String.Empty
            Exit Sub
        End If

        Select Case _ReactionAdapter.Reaction
            Case FemReactionController.ReactionType.Vz
                w_Text = My.Resources.VerticalReactionForce
            Case FemReactionController.ReactionType.M
                w_Text = My.Resources.MomentOfAForce
            Case FemReactionController.ReactionType.fz
                w_Text = My.Resources.DeformationOfSlab

        End Select

        Select Case _ReactionAdapter.Selection
            Case FemReactionController.SelectionType.LoadCases
                ' Indices are zero-based in the controller and shown one-based, so index 0 reads
                ' as 1.
                w_Text += String.Format(", {0} {1}", My.Resources.LoadingCase, _ReactionAdapter.LoadCaseIndex + 1)

            Case FemReactionController.SelectionType.Combinations
                Select Case _ReactionAdapter.ExtremeValue
                    Case FemReactionController.ExtremeValueType.Min
                        w_Text += String.Format(", {0} {1}", My.Resources.MinimumOfLoadcombination, _ReactionAdapter.CombinationIndex + 1)
                    Case FemReactionController.ExtremeValueType.Max
                        w_Text += String.Format(", {0} {1}", My.Resources.MaximumOfLoadcombination, _ReactionAdapter.CombinationIndex + 1)
                End Select

            ' Extreme selections show only the min or max caption, with no index.
            Case FemReactionController.SelectionType.Extreme
                Select Case _ReactionAdapter.ExtremeValue
                    Case FemReactionController.ExtremeValueType.Min
                        w_Text += String.Format(", {0}", My.Resources.MinimumOfExtremeValues, _ReactionAdapter.CombinationIndex)
                    Case FemReactionController.ExtremeValueType.Max
                        w_Text += String.Format(", {0}", My.Resources.MaximumOfExtremeValues, _ReactionAdapter.CombinationIndex)
                End Select

        End Select

        ' Deformation has no node or line representation, so its unit is always DeformationUnit;
        ' forces and moments choose the unit by representation and reaction.
        If _ReactionAdapter.Reaction <> FemReactionController.ReactionType.fz Then
            Select Case _ReactionAdapter.Representation
                Case FemReactionController.RepresentationType.NodeLoad
                    w_Text += String.Format(", {0}", My.Resources.LoadsOnNodes, _ReactionAdapter.CombinationIndex)
                    Select Case _ReactionAdapter.Reaction
                        Case FemReactionController.ReactionType.Vz
                            CurrentMeasurementUnit = GraphicMeasurement.PointloadUnit
                            ' The name string must match a property on GraphicMeasurement's
                            ' runtime type; otherwise GetProperty yields Nothing and the later
                            ' SetValue in MeasureToolStripMenuItem_Click fails.
                            CurrentMeasurementUnitPropertyInfo = GraphicMeasurement.GetType().GetProperty("PointloadUnit")
                        Case FemReactionController.ReactionType.M
                            CurrentMeasurementUnit = GraphicMeasurement.PointMomentUnit
                            CurrentMeasurementUnitPropertyInfo = GraphicMeasurement.GetType().GetProperty("PointMomentUnit")
                    End Select
                Case FemReactionController.RepresentationType.LineLoad
                    w_Text += String.Format(", {0}", My.Resources.KnifeEdgeLoadOnLineSupport, _ReactionAdapter.CombinationIndex)
                    Select Case _ReactionAdapter.Reaction
                        Case FemReactionController.ReactionType.Vz
                            CurrentMeasurementUnit = GraphicMeasurement.LineloadUnit
                            CurrentMeasurementUnitPropertyInfo = GraphicMeasurement.GetType().GetProperty("LineloadUnit")
                        Case FemReactionController.ReactionType.M
                            CurrentMeasurementUnit = GraphicMeasurement.LineMomentUnit
                            CurrentMeasurementUnitPropertyInfo = GraphicMeasurement.GetType().GetProperty("LineMomentUnit")
                    End Select

            End Select
        Else
            CurrentMeasurementUnit = GraphicMeasurement.DeformationUnit
            CurrentMeasurementUnitPropertyInfo = GraphicMeasurement.GetType().GetProperty("DeformationUnit")
        End If

        ' When no case above matched, the unit from an earlier call is kept and shown.
        ToolStripStatusLabel1.Text = CurrentMeasurementUnit.Symbol
        _InfoLabel.Text = w_Text
    End Sub

    Private Sub RefreshButtonState()
        ' Each check mirrors one controller value, so exactly one button per group is checked when
        ' the value matches one of the listed members.
        VzToolStripButton.Checked = _ReactionAdapter.Reaction = FemReactionController.ReactionType.Vz
        MToolStripButton.Checked = _ReactionAdapter.Reaction = FemReactionController.ReactionType.M
        DeformationToolStripButton.Checked = _ReactionAdapter.Reaction = FemReactionController.ReactionType.fz

        LoadCasesToolStripButton.Checked = _ReactionAdapter.Selection = FemReactionController.SelectionType.LoadCases
        CombinationsToolStripButton.Checked = _ReactionAdapter.Selection = FemReactionController.SelectionType.Combinations
        ExtremeToolStripButton.Checked = _ReactionAdapter.Selection = FemReactionController.SelectionType.Extreme

        PointLoadToolStripButton.Checked = _ReactionAdapter.Representation = FemReactionController.RepresentationType.NodeLoad
        DistributedLoadToolStripButton.Checked = _ReactionAdapter.Representation = FemReactionController.RepresentationType.LineLoad

        MaxToolStripButton.Checked = _ReactionAdapter.ExtremeValue = FemReactionController.ExtremeValueType.Max
        MinToolStripButton.Checked = _ReactionAdapter.ExtremeValue = FemReactionController.ExtremeValueType.Min

        ' Min and max only make sense for combinations and extreme values, so they are hidden for
        ' single load cases.
        MaxToolStripButton.Visible = _ReactionAdapter.Selection <> FemReactionController.SelectionType.LoadCases
        ' Available is read instead of Visible because Visible reports whether the item is
        ' actually shown and is False while its strip is hidden, whereas Available returns the
        ' value just assigned.
        MinToolStripButton.Visible = MaxToolStripButton.Available
        MinMaxToolStripSeparator.Visible = MaxToolStripButton.Available

        ' Extreme values have no index to choose, so the number box is hidden for them;
        ' RefreshListBox relies on this Available value.
        NumberToolStripComboBox.Visible = _ReactionAdapter.Selection <> FemReactionController.SelectionType.Extreme
        NumberToolStripSeparator.Visible = NumberToolStripComboBox.Available

        ' The deformation values toggle and its separator appear only while the deformation
        ' reaction is chosen.
        DefomationValuesVisibilityToolStripButton.Visible = _ReactionAdapter.Reaction = FemReactionController.ReactionType.fz
        DefomationValuesVisibilitySeparator.Visible = _ReactionAdapter.Reaction = FemReactionController.ReactionType.fz

        UnitVisibleToolStripButton.Checked = GraphicMeasurement.UnitVisible

    End Sub

    ''' <summary>
    ''' Mirrors the visibility controller; run on Load and on each of the controller's property
    ''' changes.
    ''' </summary>
    Private Sub RefreshVisibilityButtonState()
        FElementsVisibleToolStripButton.Checked = _FEMVisibilityAdapter.FElementVisibility
        FElementsMarkingVisibleToolStripButton.Checked = _FEMVisibilityAdapter.FElementMarkingVisibility
        FENodesVisibleToolStripButton.Checked = _FEMVisibilityAdapter.FENodesVisibility
        FENodesMarkingVisibleToolStripButton.Checked = _FEMVisibilityAdapter.FENodesMarkingVisibility
        DefomationValuesVisibilityToolStripButton.Checked = _FEMVisibilityAdapter.DeformationValuesVisibilty
    End Sub

    Private Sub RefreshListBox()
        ' Depends on the Available value set by RefreshButtonState, so RefreshButtonState must run
        ' first, as it does in Load and in ReactionAdapter_PropertyChanged.
        If NumberToolStripComboBox.Available Then

            ' --- Check if combobox needs to be repopulated
            Dim w_ControllerIndexCount As Integer = 0

            Select Case _ReactionAdapter.Selection
                Case FemReactionController.SelectionType.LoadCases
                    w_ControllerIndexCount = _ReactionAdapter.LoadCasesCount
                Case FemReactionController.SelectionType.Combinations
                    w_ControllerIndexCount = _ReactionAdapter.CombinationCount
                Case FemReactionController.SelectionType.Extreme
            End Select

            ' A rebuild is skipped only when the item count matches and the box was last filled
            ' for the same selection type. For example, switching from 3 load cases to 3
            ' combinations still rebuilds, because the selection type changed.
            If w_ControllerIndexCount = NumberToolStripComboBox.Items.Count AndAlso OldReactionAdapterSelection.HasValue AndAlso OldReactionAdapterSelection.Value = _ReactionAdapter.Selection Then
                ' Just update the selection
                Select Case _ReactionAdapter.Selection
                    Case FemReactionController.SelectionType.LoadCases
                        If _ReactionAdapter.LoadCaseIndex <> NumberToolStripComboBox.SelectedIndex Then
                            ' Setting SelectedIndex raises SelectedIndexChanged, which writes the
                            ' same index back into the controller.
                            NumberToolStripComboBox.SelectedIndex = _ReactionAdapter.LoadCaseIndex
                        Else
                            ' Nothing differs from what the box already shows.
                            Exit Sub
                        End If
                    Case FemReactionController.SelectionType.Combinations
                        If _ReactionAdapter.CombinationIndex <> NumberToolStripComboBox.SelectedIndex Then
                            NumberToolStripComboBox.SelectedIndex = _ReactionAdapter.CombinationIndex
                        Else
                            Exit Sub
                        End If
                    Case FemReactionController.SelectionType.Extreme
                        Exit Sub
                End Select
            Else
                ' Clear the combobox 
                ' Populate the combobox
                NumberToolStripComboBox.Items.Clear()
                Select Case _ReactionAdapter.Selection
                    Case FemReactionController.SelectionType.LoadCases
                        For i As Integer = 0 To _ReactionAdapter.LoadCasesCount - 1
                            NumberToolStripComboBox.Items.Add((i + 1).ToString())
                            If _ReactionAdapter.LoadCaseIndex = i Then NumberToolStripComboBox.SelectedIndex = i
                        Next

                        NumberToolStripComboBox.ToolTipText = My.Resources.ActualLoadingCase

                    Case FemReactionController.SelectionType.Combinations
                        For i As Integer = 0 To _ReactionAdapter.CombinationCount - 1
                            NumberToolStripComboBox.Items.Add((i + 1).ToString())
                            If _ReactionAdapter.CombinationIndex = i Then NumberToolStripComboBox.SelectedIndex = i
                        Next

                        NumberToolStripComboBox.ToolTipText = My.Resources.ActualLoadingCombination

                    Case FemReactionController.SelectionType.Extreme

                End Select

                ' Recorded only after a rebuild, so the next call can tell a changed selection
                ' type from an equal item count.
                OldReactionAdapterSelection = _ReactionAdapter.Selection
            End If


        End If
    End Sub

    ''' <summary>
    ''' One handler for the three selection buttons; the sender decides the SelectionType written to
    ''' the controller.
    ''' </summary>
    Private Sub LoadCasesToolStripButton_Click(sender As Object, e As EventArgs) Handles LoadCasesToolStripButton.Click, CombinationsToolStripButton.Click, ExtremeToolStripButton.Click
        If sender Is LoadCasesToolStripButton Then
            _ReactionAdapter.Selection = FemReactionController.SelectionType.LoadCases
        ElseIf sender Is CombinationsToolStripButton Then
            _ReactionAdapter.Selection = FemReactionController.SelectionType.Combinations
        ElseIf sender Is ExtremeToolStripButton Then
            _ReactionAdapter.Selection = FemReactionController.SelectionType.Extreme
        End If
        RefreshButtonState()

    End Sub

    ''' <summary>
    ''' Point load maps to NodeLoad and distributed load to LineLoad.
    ''' </summary>
    Private Sub DistributedLoadToolStripButton_Click(sender As Object, e As EventArgs) Handles PointLoadToolStripButton.Click, DistributedLoadToolStripButton.Click
        If sender Is PointLoadToolStripButton Then
            _ReactionAdapter.Representation = FemReactionController.RepresentationType.NodeLoad
        ElseIf sender Is DistributedLoadToolStripButton Then
            _ReactionAdapter.Representation = FemReactionController.RepresentationType.LineLoad
        End If
        RefreshButtonState()
    End Sub

    ''' <summary>
    ''' Writes Max or Min by sender, then refreshes the checks.
    ''' </summary>
    Private Sub MaxToolStripButton_Click(sender As Object, e As EventArgs) Handles MaxToolStripButton.Click, MinToolStripButton.Click
        If sender Is MaxToolStripButton Then
            _ReactionAdapter.ExtremeValue = FemReactionController.ExtremeValueType.Max
        ElseIf sender Is MinToolStripButton Then
            _ReactionAdapter.ExtremeValue = FemReactionController.ExtremeValueType.Min
        End If
        RefreshButtonState()

    End Sub

    ''' <summary>
    ''' Copies the chosen row into the index that matches the current selection; for Extreme nothing
    ''' is written.
    ''' </summary>
    Private Sub NumberToolStripComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NumberToolStripComboBox.SelectedIndexChanged
        Select Case _ReactionAdapter.Selection
            Case FemReactionController.SelectionType.LoadCases
                _ReactionAdapter.LoadCaseIndex = NumberToolStripComboBox.SelectedIndex
            Case FemReactionController.SelectionType.Combinations
                _ReactionAdapter.CombinationIndex = NumberToolStripComboBox.SelectedIndex
        End Select
    End Sub

    Private Sub ToolStripStatusLabel1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Opens the unit menu only on a right click while a unit symbol is shown; an empty label
        ' means no unit is active.
        If e.Button = MouseButtons.Right And ToolStripStatusLabel1.Text.Length > 0 Then
            ' The label's bounds within the status strip plus the mouse offset put the menu at the
            ' cursor, e.g. bounds X 40 and e.X 12 give 52.
            MeasureContextMenuStrip.Show(StatusStrip1, New Point(ToolStripStatusLabel1.Bounds.X + e.X, ToolStripStatusLabel1.Bounds.Y + e.Y))
        End If
    End Sub

    ''' <summary>
    ''' The type test on the current unit picks the quantity family whose unit symbols fill the
    ''' menu; the entry equal to the current symbol is checked.
    ''' </summary>
    Private Sub MeasureContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles MeasureContextMenuStrip.Opening
        Dim w_Symbols As String() = Nothing

        If TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of Linear) Then
            w_Symbols = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).GetUnitSymbols()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of Pointload) Then
            w_Symbols = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).GetUnitSymbols()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of PointMoment) Then
            w_Symbols = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).GetUnitSymbols()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of Lineload) Then
            w_Symbols = MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).GetUnitSymbols()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of LineMoment) Then
            w_Symbols = MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).GetUnitSymbols()
        End If

        ' Rebuilt on every opening, so the list always matches the unit family active at that
        ' moment.
        MeasureContextMenuStrip.Items.Clear()
        For i As Integer = 0 To w_Symbols.GetUpperBound(0)
            MeasureContextMenuStrip.Items.Add(New ToolStripMenuItem(w_Symbols(i), Nothing, AddressOf MeasureToolStripMenuItem_Click))
            CType(MeasureContextMenuStrip.Items(i), ToolStripMenuItem).Checked = w_Symbols(i) = CurrentMeasurementUnit.Symbol
        Next
    End Sub

    ''' <summary>
    ''' Looks up the clicked symbol among the units of the current family, makes it current and
    ''' writes it by reflection into the GraphicMeasurement property recorded by RefreshInfoText.
    ''' The loop does not stop at a match, so with duplicate symbols the last matching unit wins.
    ''' </summary>
    Private Sub MeasureToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim w_MeasurementUnits() As MeasurementUnit = Nothing
        Dim w_Symbol As String

        w_Symbol = CType(sender, ToolStripMenuItem).Text

        If TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of Linear) Then
            w_MeasurementUnits = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).GetUnits()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of Pointload) Then
            w_MeasurementUnits = MeasurementBase(Of Pointload, MeasurementUnit(Of Pointload)).GetUnits()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of PointMoment) Then
            w_MeasurementUnits = MeasurementBase(Of PointMoment, MeasurementUnit(Of PointMoment)).GetUnits()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of Lineload) Then
            w_MeasurementUnits = MeasurementBase(Of Lineload, MeasurementUnit(Of Lineload)).GetUnits()
        ElseIf TypeOf CurrentMeasurementUnit Is MeasurementUnit(Of LineMoment) Then
            w_MeasurementUnits = MeasurementBase(Of LineMoment, MeasurementUnit(Of LineMoment)).GetUnits()
        End If


        For i As Integer = 0 To w_MeasurementUnits.GetUpperBound(0)
            If w_MeasurementUnits(i).Symbol = w_Symbol Then
                CurrentMeasurementUnit = w_MeasurementUnits(i)
                ' Writing the property is what changes the unit used by the graphic;
                ' CurrentMeasurementUnit alone only drives the status label.
                CurrentMeasurementUnitPropertyInfo.SetValue(GraphicMeasurement, w_MeasurementUnits(i), Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any change on the measurement controller re-shows the current symbol, or clears the label
    ''' while no unit has been chosen yet.
    ''' </summary>
    Private Sub GraphicMeasurement_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        If CurrentMeasurementUnit IsNot Nothing Then
            ToolStripStatusLabel1.Text = CurrentMeasurementUnit.Symbol
        Else
            ToolStripStatusLabel1.Text = String.Empty
        End If
    End Sub

    Private Sub UnitVisibleToolStripButton_Click(sender As Object, e As EventArgs) Handles UnitVisibleToolStripButton.Click
        ' Copies the button's checked state at click time into the controller.
        GraphicMeasurement.UnitVisible = UnitVisibleToolStripButton.Checked
    End Sub

    ''' <summary>
    ''' Each button flips the controller flag by reading and negating it rather than using the
    ''' button's Checked value; the checks are updated only through
    ''' FEMVisibilityAdapter_PropertyChanged.
    ''' </summary>
    Private Sub FElementsVisibleToolStripButton_Click(sender As Object, e As EventArgs) Handles FElementsVisibleToolStripButton.Click, FElementsMarkingVisibleToolStripButton.Click, FENodesVisibleToolStripButton.Click, FENodesMarkingVisibleToolStripButton.Click, DefomationValuesVisibilityToolStripButton.Click
        If sender Is FElementsVisibleToolStripButton Then
            _FEMVisibilityAdapter.FElementVisibility = Not _FEMVisibilityAdapter.FElementVisibility
        ElseIf sender Is FElementsMarkingVisibleToolStripButton Then
            _FEMVisibilityAdapter.FElementMarkingVisibility = Not _FEMVisibilityAdapter.FElementMarkingVisibility
        ElseIf sender Is FENodesVisibleToolStripButton Then
            _FEMVisibilityAdapter.FENodesVisibility = Not _FEMVisibilityAdapter.FENodesVisibility
        ElseIf sender Is FENodesMarkingVisibleToolStripButton Then
            _FEMVisibilityAdapter.FENodesMarkingVisibility = Not _FEMVisibilityAdapter.FENodesMarkingVisibility
        ElseIf sender Is DefomationValuesVisibilityToolStripButton Then
            _FEMVisibilityAdapter.DeformationValuesVisibilty = Not _FEMVisibilityAdapter.DeformationValuesVisibilty
        End If
    End Sub

    Private Sub FEMVisibilityAdapter_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RefreshVisibilityButtonState()
    End Sub

    ''' <summary>
    ''' Supplies the file name for the picture's context menu, wired in the Picture setter:
    ''' "Position " plus the model position when a view controller is registered, else just
    ''' "Position".
    ''' </summary>
    Protected Overrides Function GetFileName() As String
        Dim w_Text As String

        Dim viewController = m_serviceContainer.GetService(Of SellaVia.Common.IViewController)()
        If viewController IsNot Nothing Then
            Dim w_CurrentPosition As HitPosition = viewController.Model
            w_Text = $"Position {w_CurrentPosition.Position}"
        Else
            w_Text = "Position"
        End If

        Return w_Text
    End Function

    Private Sub ToolStripButton1_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' Print preview runs only when a printing service is registered; otherwise the click does
        ' nothing.
        Dim printing = m_serviceContainer.GetService(Of HIT.Contract.IPrinting)()
        If printing IsNot Nothing Then
            printing.PreView(HIT.Contract.EPrintSubject.FEM)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the culture-dependent info text, then relabels every ToolStripButton on the six
    ''' strips. Text and tooltip are looked up first in this form's resources, then in
    ''' frmViewEdit3D's, then in frmViewEdit2D's, and the first non-empty value wins. When all three
    ''' are empty, the last lookup's result is assigned as is. Items other than ToolStripButton,
    ''' such as the combo box and separators, keep their text.
    ''' </summary>
    Private Sub CultureChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim componentResourceManager = New ComponentResourceManager(Me.GetType())
        Dim componentResourceManagerFrmViewEdit3D = New ComponentResourceManager(GetType(frmViewEdit3D))
        Dim componentResourceManagerFrmViewEdit2D = New ComponentResourceManager(GetType(frmViewEdit2D))

        ' Content
        RefreshInfoText()

        Dim fillButtonToolTipText As New Action(Of ToolStripButton)(
            Sub(button As ToolStripButton)
                ' ToolTipText
                Dim value = componentResourceManager.GetString($"{button.Name}.ToolTipText")
                If String.IsNullOrEmpty(value) Then
                    value = componentResourceManagerFrmViewEdit3D.GetString($"{button.Name}.ToolTipText")
                End If
                If String.IsNullOrEmpty(value) Then
                    value = componentResourceManagerFrmViewEdit2D.GetString($"{button.Name}.ToolTipText")
                End If
                button.ToolTipText = value
            End Sub)

        Dim fillButtonText As New Action(Of ToolStripButton)(
           Sub(button As ToolStripButton)
               ' Text
               Dim value = componentResourceManager.GetString($"{button.Name}.Text")
               If String.IsNullOrEmpty(value) Then
                   value = componentResourceManagerFrmViewEdit3D.GetString($"{button.Name}.Text")
               End If
               If String.IsNullOrEmpty(value) Then
                   value = componentResourceManagerFrmViewEdit2D.GetString($"{button.Name}.Text")
               End If
               button.Text = value

           End Sub)


        ' Includes the hidden debug strip, so its buttons are relabelled too.
        Dim toolStrips As New List(Of ToolStrip)
        toolStrips.Add(DebugToolStrip)
        toolStrips.Add(WorkToolStrip2)
        toolStrips.Add(WorkToolStrip)
        toolStrips.Add(MainToolStrip)
        toolStrips.Add(ModeltoolStrip)
        toolStrips.Add(MoveDriveToolStrip)

        For Each toolStrip In toolStrips
            For Each item In toolStrip.Items
                If TypeOf item Is ToolStripButton Then
                    Dim button = CType(item, ToolStripButton)
                    fillButtonText(button)
                    fillButtonToolTipText(button)
                End If
            Next
        Next

    End Sub

End Class
