' Event handlers of the input form that keep a HitPosition model and the form's controls in step
' in both directions. Control events write edited values into locPosition, its GeneralStatements
' and UsableElements, and the bearing's SpringConstant. ModelPropertyChanged, called through the
' IView contract, pushes model changes back into the controls. The tab control drives a
' step-by-step flow: continue and back buttons move between tabs, leaving a tab runs validation,
' and continuing past the last tab starts the calculation service. locPosition has to refer to the
' current position before any control handler runs, since each one dereferences it; the "IModel"
' notification assigns it from the controller's model.
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports SellaVia
Imports SellaVia.Measurement
Imports SellaVia.Log
Imports System.ComponentModel

Partial Public Class frmInput
    Inherits System.Windows.Forms.Form
    Implements SellaVia.Data.IDataSelectedElementHandling, SellaVia.Common.IView, IAllControlsValidating

#Region "IView implementation"

    ''' <summary>
    ''' Dispatches on the notified property path. "IModel" means the controller now holds another
    ''' position, so locPosition is read again and the whole form is refilled. The other cases
    ''' refresh only the controls that depend on the changed property, and names not listed are
    ''' ignored.
    ''' </summary>
    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IView.ModelPropertyChanged
        Try
            Select Case e.PropertyName
                Case "IModel"
                    ' A model that is not a HitPosition makes this cast throw; the Catch below
                    ' logs it.
                    locPosition = CType(ViewController.Model, Project.HitPosition)
                    FillTypeOfSlabComboBox(False)
                    RestoreFormValues()
                    SetCoutinueButton(TabControl1.SelectedIndex)
                    CheckHIT2ElementCheckBoxes()

                Case "GeneralStatements.DesignCode"
                    Me.DesignCodeChanged()
                    Me.SetDefaultValues()
                    SetCoutinueButton(TabControl1.SelectedIndex)
                    CheckHIT2ElementCheckBoxes()
                Case "Geomentry.GeometryCase"
                    GeometryCaseChanged()
                    RestoreFormValues()
                    SetCoutinueButton(TabControl1.SelectedIndex)
                    CheckHIT2ElementCheckBoxes()
                Case "GeneralStatements.InsulatingWidth"
                    FillTypeOfSlabComboBox(False)
                Case "HitBearingCase2.Piece"
                    CheckHIT2ElementCheckBoxes()
                Case "GeneralStatements.ArrangeInfillsBetweenBearings", "GeneralStatements.UseEdgeInfills", "UsableElements.ElementsCuttingWasteOptimization"
                    RestoreFormValues()

                Case "GeneralStatements.MaximumUtilization"
                    ' The model holds a fraction and the field a percentage. The 0.001 tolerance
                    ' means the field is written only on a real difference. For example, model
                    ' 0.85 gives 85, and a field already showing 85 is left alone, so a typed
                    ' value is not overwritten by its own round trip through the Validating
                    ' handler below.
                    If System.Math.Abs(Me.MaxUtilizationIndexLabelNumEditNL.Value - locPosition.GeneralStatements.MaximumUtilization * 100) > 0.001 Then
                        Me.MaxUtilizationIndexLabelNumEditNL.Value = locPosition.GeneralStatements.MaximumUtilization * 100
                    End If

            End Select
        Catch ex As Exception
            ' Errors are logged together with the XML of the current position, fetched again from
            ' the controller through the application services rather than taken from locPosition.
            LogWriter.Write(ELogType.Error, ex, ApplicationServices.getSingletonService(Of SellaVia.Services.IDataElementService).Root.GetDataXML(CType(CType(CType(ApplicationServices.GetInstance(), SellaVia.Common.IApplicationServices).GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController).Model, Project.HitPosition)))

        End Try

    End Sub

#End Region

#Region "Populate Form"

    ''' <summary>
    ''' The selected Concrete object goes straight into the model; this combo sets Concrete and the
    ''' next one sets ConcreteSlab.
    ''' </summary>
    Private Sub ConcreteComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConcreteComboBox.SelectedIndexChanged
        locPosition.GeneralStatements.Concrete = CType(Me.ConcreteComboBox.SelectedItem, Project.Concrete)
    End Sub

    Private Sub ConcreteSlabComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConcreteSlabComboBox.SelectedIndexChanged
        locPosition.GeneralStatements.ConcreteSlab = CType(Me.ConcreteSlabComboBox.SelectedItem, Project.Concrete)
    End Sub

    Private Sub frmInput_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Detaching keeps the controller from calling ModelPropertyChanged on a closed form; a form
        ' docked into the main window gets no FormClosing.
        Me.ViewController.Detach(Me)
        ' Each removal is guarded, so disposing a form whose service fields were never assigned
        ' does not throw.
        If Not _ValidatingController Is Nothing Then
            RemoveHandler _ValidatingController.MessageListChanged, AddressOf ValidatingController_MessageListChanged
        End If
        If Not locAppMeasureUnit Is Nothing Then
            RemoveHandler locAppMeasureUnit.MeasureUnitChanged, AddressOf locAppMeasureUnit_MeasureUnitChanged
        End If
        If Not m_LanguageService Is Nothing Then
            RemoveHandler m_LanguageService.CultureChanged, AddressOf Me.CultureChanged
        End If
        PlusService = Nothing
    End Sub

#End Region

#Region "Tabcontrol - Selecting Event"


    ''' <summary>
    ''' Mirrors the text into the model as it will read after this keystroke, before the TextBox
    ''' itself changes. With no selection the character is appended ("P1" plus "2" gives "P12");
    ''' with a selection the model text becomes just that character. Keys that are not letters or
    ''' digits are not mirrored here; the Validated handler below copies the final text.
    ''' </summary>
    Private Sub PositionTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles PositionTextBox.KeyPress
        If Char.IsLetterOrDigit(e.KeyChar) Then
            If Me.PositionTextBox.SelectionLength = 0 Then
                DirectCast(Me.locPosition, SellaVia.Data.DataElement).Text = Me.PositionTextBox.Text & e.KeyChar
            Else
                DirectCast(Me.locPosition, SellaVia.Data.DataElement).Text = e.KeyChar
            End If
        End If
    End Sub

    Private Sub PositionTextBox_Validated(sender As Object, e As System.EventArgs) Handles PositionTextBox.Validated
        DirectCast(Me.locPosition, SellaVia.Data.DataElement).Text = Me.PositionTextBox.Text
    End Sub

    Private Sub CommentTextBox_Validated(sender As Object, e As System.EventArgs) Handles CommentTextBox.Validated
        Me.locPosition.Comment = Me.CommentTextBox.Text
    End Sub
    Private Sub CountNumEdit_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CountNumEdit.Validating
        ' CInt rounds a fractional value to the nearest integer, with ties going to the even
        ' number.
        locPosition.Count = CInt(Me.CountNumEdit.Value)
    End Sub
    Private Sub MaxUtilizationIndexLabelNumEditNL_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaxUtilizationIndexLabelNumEditNL.Validating
        ' The percent in the field becomes a fraction in the model, e.g. 85 is stored as 0.85;
        ' ModelPropertyChanged multiplies by 100 on the way back.
        Me.locPosition.GeneralStatements.MaximumUtilization = Me.MaxUtilizationIndexLabelNumEditNL.Value / 100
    End Sub

    Private Sub FireProtectionComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FireProtectionComboBox.SelectedIndexChanged
        ' The combo holds ValueListItem entries whose Value carries the enum member; the slab
        ' type, cutting and sorting combos follow the same pattern.
        Dim locValueListItem = CType(Me.FireProtectionComboBox.SelectedItem, SellaVia.ValueListItem)
        Me.locPosition.GeneralStatements.FireProtection = CType(locValueListItem.Value, FireProtectionType)
    End Sub
    Private Sub TypeOfSlabComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeOfSlabComboBox.SelectedIndexChanged
        Dim locValueListItem = CType(Me.TypeOfSlabComboBox.SelectedItem, SellaVia.ValueListItem)
        Me.locPosition.GeneralStatements.SlabType = CType(locValueListItem.Value, SlabType)
    End Sub
    Private Sub CutOptimizingComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutOptimizingComboBox.SelectedIndexChanged
        Dim locValueListItem = CType(Me.CutOptimizingComboBox.SelectedItem, SellaVia.ValueListItem)
        Me.locPosition.GeneralStatements.CuttingType = CType(locValueListItem.Value, CuttingType)
    End Sub

    Private Sub Case3PreselectionComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Case3PreselectionComboBox.SelectedIndexChanged

    End Sub

    Private Sub TabControl1_Deselecting(sender As Object, e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Deselecting
        ' Runs before the user leaves a tab. The same CancelEventArgs are passed on, so a
        ' validator can set Cancel and keep the current tab. Tab 0 uses the form's own
        ' IAllControlsValidating implementation, and tab 1 delegates to the two embedded inputs
        ' when they implement the interface. Other tabs are not checked.
        Select Case e.TabPageIndex
            Case 0

                Me.Validating(Me, e)

            Case 1

                If TypeOf wHhitInput Is IAllControlsValidating Then
                    DirectCast(wHhitInput, IAllControlsValidating).Validating(Me, e)
                End If

                If TypeOf wGeoSlab Is IAllControlsValidating Then
                    DirectCast(wGeoSlab, IAllControlsValidating).Validating(Me, e)
                End If

        End Select

    End Sub

    Public Sub Validating(sender As Object, e As CancelEventArgs) Implements IAllControlsValidating.Validating
    End Sub

    ''' <summary>
    ''' Shared by the continue buttons of three tabs. Until the last tab it moves one tab forward;
    ''' with four tabs, indices 0 to 2 advance. On index 3 the clicked button is repainted and the
    ''' ICalculation service from the application services is started.
    ''' </summary>
    Private Sub CommonContinueButton_Click(sender As Object, e As EventArgs) Handles CommonContinueButton.Click, GeometryContinueButton.Click, LoadsContinueButton.Click
        If Me.TabControl1.SelectedIndex < Me.TabControl1.TabCount - 1 Then
            Me.TabControl1.SelectedIndex += 1
        Else
            DirectCast(sender, Button).Refresh()
            DirectCast(CType(ApplicationServices.GetInstance(), SellaVia.Common.IApplicationServices).GetService(GetType(ICalculation)), ICalculation).Start()
        End If
    End Sub

    Private Sub GeometryBackButton_Click(sender As Object, e As EventArgs) Handles GeometryBackButton.Click, LoadsBackButton.Click
        ' Stops at the first tab, since index 0 has nothing to go back to.
        If Me.TabControl1.SelectedIndex > 0 Then
            Me.TabControl1.SelectedIndex -= 1
        End If
    End Sub


#Region "TabPage Bearing"
    Private Sub SpringConstantDefaultRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SpringConstantDefaultRadioButton.CheckedChanged
        ' The radio button state is mirrored into DefaultValues, and the stiffness inputs, the
        ' infinite button and the wizard are usable only with custom values. Choosing defaults
        ' also resets the component and shows Cvz and Cm in the user's current units with no
        ' decimals. Without a SpringConstant component nothing changes, not even the enabled
        ' states.
        Dim springConstant As SpringConstant = Me.locPosition.Bearing.GetComponent(Of SpringConstant)()
        If springConstant IsNot Nothing Then
            springConstant.DefaultValues = Me.SpringConstantDefaultRadioButton.Checked
            Me.CvzNumEditNL.Enabled = Not Me.SpringConstantDefaultRadioButton.Checked
            Me.CmNumEditNL.Enabled = Not Me.SpringConstantDefaultRadioButton.Checked
            Me.InfiniteButton.Enabled = Not Me.SpringConstantDefaultRadioButton.Checked
            Me.SpringConstantWizardButton.Enabled = Not Me.SpringConstantDefaultRadioButton.Checked
            If springConstant.DefaultValues Then
                springConstant.SetDefaultValues()
                Me.CvzNumEditNL.Text = springConstant.Cvz(Me.locAppMeasureUnit.CvzSpringStiffnessUnit).ToString("0")
                Me.CmNumEditNL.Text = springConstant.Cm(Me.locAppMeasureUnit.CmTorsionalStiffnessUnit).ToString("0")
            End If
        End If
    End Sub

    Private Sub InfiniteButton_Click(sender As Object, e As EventArgs) Handles InfiniteButton.Click
        Dim springConstant = Me.locPosition.Bearing.GetComponentObject(Of SpringConstant)()
        If springConstant IsNot Nothing Then
            ' SetRigidSupport changes the stored stiffness values; the fields are then rewritten
            ' in display units so they match the model.
            springConstant.SetRigidSupport()
            Me.CvzNumEditNL.Text = springConstant.Cvz(Me.locAppMeasureUnit.CvzSpringStiffnessUnit).ToString("0")
            Me.CmNumEditNL.Text = springConstant.Cm(Me.locAppMeasureUnit.CmTorsionalStiffnessUnit).ToString("0")
        End If
    End Sub
    Private Sub CvzNumEditNL_Validating(sender As Object, e As CancelEventArgs) Handles CvzNumEditNL.Validating
        ' The field value is taken in the current display unit and stored through the unit-aware
        ' Cvz accessor. A bearing without a SpringConstant component (case 1.x) keeps nothing.
        Dim springConstant = Me.locPosition.Bearing.GetComponentObject(Of SpringConstant)()
        If springConstant IsNot Nothing Then
            springConstant.Cvz(Me.locAppMeasureUnit.CvzSpringStiffnessUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
        End If
    End Sub
    ''' <summary>
    ''' Works like the Cvz handler: the field is read in the current torsional stiffness unit and
    ''' stored through the unit-aware Cm accessor.
    ''' </summary>
    Private Sub CmNumEditNL_Validating(sender As Object, e As CancelEventArgs) Handles CmNumEditNL.Validating
        Dim springConstant = Me.locPosition.Bearing.GetComponentObject(Of SpringConstant)()
        If springConstant IsNot Nothing Then
            springConstant.Cm(Me.locAppMeasureUnit.CmTorsionalStiffnessUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
        End If
    End Sub

    Private Sub SpringConstantWizardButton_Click(sender As Object, e As EventArgs) Handles SpringConstantWizardButton.Click
        Dim wizard As New frmSpringConstantWizard
        ' Values are written only when the wizard closes with OK. Cvz is taken from the bottom
        ' calculation alone, while Cm is the sum of the top, slab and bottom contributions; for
        ' example, 10 + 20 + 30 gives 60 kNm/rad/m. Both are stored in fixed units and then shown
        ' again in the user's units.
        Dim dialogResult = wizard.Display()
        If dialogResult = DialogResult.OK Then
            Dim sc = Me.locPosition.Bearing.GetComponentObject(Of SpringConstant)()
            sc.Cvz(SpringStiffness.kN_m_m) = sc.CalcValuesBottom.GetCvz()
            sc.Cm(TorsionalStiffness.kNm_rad_m) = sc.CalcValuesTop.GetCm() + sc.CalcValuesSlab.GetCm() + sc.CalcValuesBottom.GetCm()
            Me.CvzNumEditNL.Text = sc.Cvz(Me.locAppMeasureUnit.CvzSpringStiffnessUnit).ToString("0")
            Me.CmNumEditNL.Text = sc.Cm(Me.locAppMeasureUnit.CmTorsionalStiffnessUnit).ToString("0")
        End If
    End Sub
#End Region

    Private Sub TabControl1_Selecting(sender As Object, e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting
        ' Uses the index of the tab about to be shown, so the continue button state is set before
        ' the page appears.
        Me.SetCoutinueButton(e.TabPageIndex)
    End Sub
    Private Sub frmInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F5 starts the calculation only when a calculation service is held in _Calculation.
        If e.KeyData = Keys.F5 AndAlso Me._Calculation IsNot Nothing Then

            Me._Calculation.Start()
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Records the work place name of the chosen tab on mWorkPlaceManage. The bearing tab is
        ' recognised by its Name string, and any other tab leaves the previous work place in
        ' place.
        If TabControl1.SelectedTab Is CommonTabPage Then
            mWorkPlaceManage.WorkPlace = "Common"

        ElseIf TabControl1.SelectedTab Is GeometryTabPage Then
            mWorkPlaceManage.WorkPlace = "Geometry"
        ElseIf TabControl1.SelectedTab Is LoadsTabPage Then
            mWorkPlaceManage.WorkPlace = "Loads"
        Else
            If TabControl1.SelectedTab.Name = "BearingTabPage" Then
                mWorkPlaceManage.WorkPlace = "Bearing"
            End If

        End If

    End Sub

#End Region


    Private Sub CalculationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalculationButton.Click
        ApplicationCommands.CalculationCommand.Execute()
    End Sub

    Private Sub ValidatingController_MessageListChanged(ByVal sender As Object, ByVal e As MessageListEventArgs)

        ' Only an Error status disables calculation; other statuses leave both buttons usable. The
        ' tab's own calculation button is optional.
        Me.CalculationButton.Enabled = _ValidatingController.Status <> Status.Error

        If Me._TabCalculationButton IsNot Nothing Then
            Me._TabCalculationButton.Enabled = _ValidatingController.Status <> Status.Error
        End If

    End Sub


#Region "TabPage Elements"

    Private Sub ElementsCheckBox_Click(sender As Object, e As EventArgs) Handles Elements25cmCheckBox.Click, Elements50cmCheckBox.Click, Elements100cmCheckBox.Click
        Dim senderCheckBox = CType(sender, CheckBox)
        Dim uncheckedCount = 0

        ' AutoCheck is off, so Checked is still the old state here. The toggle below is skipped
        ' only when it would uncheck the last checked size; it raises CheckedChanged, which
        ' writes the model.
        If Not senderCheckBox.Checked Then uncheckedCount += 1
        If senderCheckBox IsNot Me.Elements100cmCheckBox AndAlso Me.Elements100cmCheckBox.Checked Then uncheckedCount += 1
        If senderCheckBox IsNot Me.Elements50cmCheckBox AndAlso Me.Elements50cmCheckBox.Checked Then uncheckedCount += 1
        If senderCheckBox IsNot Me.Elements25cmCheckBox AndAlso Me.Elements25cmCheckBox.Checked Then uncheckedCount += 1

        ' Example: only 25 cm is checked and the user clicks it. The sender adds nothing and no
        ' other box is checked, so uncheckedCount stays 0 and the box keeps its tick. Clicking a
        ' box that is not ticked always adds 1 and toggles it on.
        If uncheckedCount > 0 Then
            senderCheckBox.Checked = Not senderCheckBox.Checked
        End If

        ' After the 25 cm box changes, the geometry and bearing rules may force it back on.
        If senderCheckBox Is Me.Elements25cmCheckBox Then
            Me.CheckHIT2ElementCheckBoxes()
        End If

    End Sub


    Private Sub Elemente100cmCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles Elements100cmCheckBox.CheckedChanged
        ' Each CheckedChanged handler writes one size flag. They fire both for user clicks and for
        ' code that sets Checked, such as CheckHIT2ElementCheckBoxes.
        Me.locPosition.GeneralStatements.UsableElements.Elements100cm = Elements100cmCheckBox.Checked
    End Sub

    Private Sub Elemente50cmCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles Elements50cmCheckBox.CheckedChanged
        Me.locPosition.GeneralStatements.UsableElements.Elements50cm = Elements50cmCheckBox.Checked
    End Sub

    Private Sub Elemente25cmCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles Elements25cmCheckBox.CheckedChanged
        Me.locPosition.GeneralStatements.UsableElements.Elements25cm = Elements25cmCheckBox.Checked
    End Sub

    Private Sub ElementsInfillsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ElementsInfillsCheckBox.CheckedChanged
        Me.locPosition.GeneralStatements.UsableElements.ElementsInfills = ElementsInfillsCheckBox.Checked
    End Sub

#End Region

#Region "FillInputsPanels"

    Private Function GetString(ByVal value As EInsulatingWidth) As String
        ' Shows the enum member name followed by its numeric value in millimetres; a member whose
        ' value is 120 ends in " (120 mm)".
        Return String.Concat(value.ToString, " (", CInt(value).ToString, " mm)")
    End Function

    Private Sub GeneralGroupBox_VisibleChanged(sender As Object, e As EventArgs) Handles GeneralGroupBox.VisibleChanged
        ' Refills the input panels only when the group box becomes visible, not when it is hidden.
        If Me.GeneralGroupBox.Visible Then
            FillInputsPanels()
        End If

    End Sub

    Private Sub ElementsInfillsCheckBox_Click(sender As Object, e As EventArgs) Handles ElementsInfillsCheckBox.Click
        Me.CheckHIT2ElementCheckBoxes()
    End Sub

    ''' <summary>
    ''' Setzt eine zu Position passende Auswahl an Schalungselementen.
    ''' </summary>
    ''' <remarks>
    ''' Der Wert der CheckBoxen kann geändert werden.
    ''' </remarks>
    Private Sub CheckHIT2ElementCheckBoxes()

        ' In geometry cases Case1_1 and Case1_2, the 25 cm elements and infills are ticked and
        ' locked, and the method returns before the other rules. Setting Checked raises the
        ' CheckedChanged handlers, which store the flags in UsableElements.
        Dim geometryCase = Me.locPosition.Geometry.GeometryCase

        If geometryCase = "Case1_1" OrElse geometryCase = "Case1_2" Then

            Me.Elements25cmCheckBox.Checked = True
            Me.ElementsInfillsCheckBox.Checked = True

            Me.Elements25cmCheckBox.Enabled = False
            Me.ElementsInfillsCheckBox.Enabled = False

            Return
        End If


        'Nicht Schalungselemente Endlos
        If Not Me.ElementsEndlessRadioButton.Checked Then

            ' A one-piece bearing forces 25 cm elements and infills on and locks them, while a
            ' multi-piece bearing makes them editable again. With no HitBearingBase component the
            ' boxes stay as they are. The 100 and 50 cm boxes are not touched in this branch.
            Dim bearingCase2 As HitBearingBase = Me.locPosition.Bearing.GetComponent(Of HitBearingBase)()

            If bearingCase2 IsNot Nothing Then
                If bearingCase2.Piece = BearingPieceType.OnePiece Then

                    Me.Elements25cmCheckBox.Checked = True
                    Me.ElementsInfillsCheckBox.Checked = True

                    Me.Elements25cmCheckBox.Enabled = False
                    Me.ElementsInfillsCheckBox.Enabled = False


                Else

                    Me.Elements25cmCheckBox.Enabled = True
                    Me.ElementsInfillsCheckBox.Enabled = True

                End If
            End If

        Else

            ' Endless elements disable all four size choices, matching
            ' ElementsEndlessRadioButton_CheckedChanged.
            Me.Elements25cmCheckBox.Enabled = False
            Me.ElementsInfillsCheckBox.Enabled = False
            Me.Elements100cmCheckBox.Enabled = False
            Me.Elements50cmCheckBox.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Looks for bearing parts that touch their predecessor, meaning an x0 under 0.001 mm. It
    ''' checks the X list and, for a HitBearingCase3, also the Y list. Only multi-piece bearings
    ''' outside Case1_1 and Case1_2 are examined. If any touching part is found, the user is asked
    ''' whether to join the parts; on Yes, each touching part is merged into the one before it.
    ''' </summary>
    Private Sub CheckBearingDistanceNull()
        Dim geometryCase = Me.locPosition.Geometry.GeometryCase

        If geometryCase <> "Case1_1" AndAlso geometryCase <> "Case1_2" Then

            Dim bearingCase2 As HitBearingBase = Me.locPosition.Bearing.GetComponent(Of HitBearingBase)()

            If bearingCase2 IsNot Nothing Then
                If bearingCase2.Piece <> BearingPieceType.OnePiece Then
                    Dim bearingCase3 As HitBearingCase3 = TryCast(bearingCase2, HitBearingCase3)


                    Dim distanceNullX As Boolean = False
                    Dim distanceNullY As Boolean = False

                    Dim xBearingParts As BearingPartList = bearingCase2.XBearingParts
                    Dim yBearingparts As BearingPartList = Nothing

                    If bearingCase3 IsNot Nothing Then
                        yBearingparts = bearingCase3.YBearingParts
                    End If


                    If xBearingParts IsNot Nothing Then
                        ' The search starts at index 1 because the first part has no predecessor,
                        ' so its own x0 is not tested.
                        For i = 1 To xBearingParts.Count - 1
                            If xBearingParts(i).x0(Linear.mm) < 0.001 Then
                                distanceNullX = True
                                Exit For
                            End If
                        Next

                    End If

                    If yBearingparts IsNot Nothing Then
                        For i = 1 To yBearingparts.Count - 1
                            If yBearingparts(i).x0(Linear.mm) < 0.001 Then
                                distanceNullY = True
                                Exit For
                            End If
                        Next

                    End If

                    If (distanceNullX = True OrElse distanceNullY = True) Then
                        If MessageBox.Show(My.Resources.ItSupportsANumberNextToEachOtherShouldThey, My.Resources.InputResources.InfoText, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then

                            ' The controller is disabled while the lists are edited and re-enabled
                            ' afterwards, followed by a single Refresh.
                            Me.ViewController.Enabled = False

                            If distanceNullX = True Then

                                Dim i As Integer = 1
                                ' To merge, part i takes the combined length and x0, then part i-1
                                ' is removed. For example, A (l 200, x0 100) followed by B (l 300,
                                ' x0 0) leaves one part with l 500 and x0 100. After RemoveAt, the
                                ' next unchecked part already sits at index i, so i advances only
                                ' when no merge happened. A chain of touching parts therefore
                                ' collapses into one.
                                While i < xBearingParts.Count

                                    If xBearingParts(i).x0(Linear.mm) < 0.001 Then

                                        xBearingParts(i).l(Linear.mm) += xBearingParts(i - 1).l(Linear.mm)
                                        xBearingParts(i).x0(Linear.mm) += xBearingParts(i - 1).x0(Linear.mm)
                                        xBearingParts.RemoveAt(i - 1)

                                    Else
                                        i += 1
                                    End If
                                End While

                            End If

                            If distanceNullY = True Then
                                ' Performs the same merge on the Y parts, which exist only when
                                ' the bearing is a HitBearingCase3.
                                Dim i As Integer = 1
                                While i < yBearingparts.Count

                                    If yBearingparts(i).x0(Linear.mm) < 0.001 Then

                                        yBearingparts(i).l(Linear.mm) += yBearingparts(i - 1).l(Linear.mm)
                                        yBearingparts(i).x0(Linear.mm) += yBearingparts(i - 1).x0(Linear.mm)
                                        yBearingparts.RemoveAt(i - 1)
                                    Else
                                        i += 1
                                    End If

                                End While

                            End If

                            Me.ViewController.Enabled = True
                            Me.ViewController.Refresh()

                        End If
                    End If
                End If

            End If

        End If

    End Sub
#End Region

#Region "UsableElements"

    Private Sub ElemensCustomFitRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ElemensCustomFitRadioButton.CheckedChanged
        ' The two radio buttons are kept exclusive by hand. Custom fit first enables all four
        ' boxes and then lets CheckHIT2ElementCheckBoxes lock whatever the geometry or bearing
        ' forces.
        If Me.ElemensCustomFitRadioButton.Checked Then
            Me.ElementsEndlessRadioButton.Checked = False
            Me.locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit

            Me.Elements100cmCheckBox.Enabled = True
            Me.Elements50cmCheckBox.Enabled = True
            Me.Elements25cmCheckBox.Enabled = True
            Me.ElementsInfillsCheckBox.Enabled = True

            CheckHIT2ElementCheckBoxes()
        End If
    End Sub

    Private Sub ElementsEndlessRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ElementsEndlessRadioButton.CheckedChanged
        ' Endless turns off custom fit and disables all size choices; their checked state and the
        ' model flags are kept.
        If Me.ElementsEndlessRadioButton.Checked Then
            Me.ElemensCustomFitRadioButton.Checked = False
            Me.locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.Endless

            Me.Elements100cmCheckBox.Enabled = False
            Me.Elements50cmCheckBox.Enabled = False
            Me.Elements25cmCheckBox.Enabled = False
            Me.ElementsInfillsCheckBox.Enabled = False
        End If

    End Sub

#End Region

#Region "Common Slab"

    Private Sub chkbxArrangeInfills_CheckedChanged(sender As Object, e As EventArgs) Handles chkbxArrangeInfills.CheckedChanged
        Me.locPosition.GeneralStatements.ArrangeInfillsBetweenBearings = Me.chkbxArrangeInfills.Checked
    End Sub

    Private Sub chkbxUseEdgeInfills_CheckedChanged(sender As Object, e As EventArgs) Handles chkbxUseEdgeInfills.CheckedChanged
        Me.locPosition.GeneralStatements.UseEdgeInfills = Me.chkbxUseEdgeInfills.Checked
    End Sub

#End Region

#Region "Layout"

    Private Sub frmInput_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Me.SetSplitContainerLayout()

    End Sub

    Private Sub SetSplitContainerLayout()

        ' This is the space left beside the tab control in the client area. For example, a client
        ' height of 600 with a 560 tab control leaves 40, and the button panel gets that height
        ' unless its minimum height is larger.
        Dim heightOfTabPageHeader = Me.ClientSize.Height - Me.TabControl1.Height

        Me.ButtonPanel.Height = System.Math.Max(heightOfTabPageHeader, Me.ButtonPanel.MinimumSize.Height)

    End Sub

#End Region

    Private Sub locAppMeasureUnit_MeasureUnitChanged(sender As Object, e As EventArgs)
        ' Only the Cvz and Cm unit changes are handled. The unit label shows the new symbol in
        ' brackets and, when a SpringConstant exists, the value is reformatted in that unit as a
        ' whole number. The stored value itself is unchanged.
        Select Case DirectCast(e, PropertyChangedEventArgs).PropertyName
            Case "CvzSpringStiffnessUnit"
                Me.CvzIndexLabel.TextMeasure = String.Format("[{0}]", Me.locAppMeasureUnit.CvzSpringStiffnessUnit.Symbol)
                Dim springConstant = Me.locPosition.Bearing.GetComponentObject(Of SpringConstant)()
                If springConstant IsNot Nothing Then Me.CvzNumEditNL.Text = springConstant.Cvz(Me.locAppMeasureUnit.CvzSpringStiffnessUnit).ToString("0")
            Case "CmTorsionalStiffnessUnit"
                Me.CmIndexLabel.TextMeasure = String.Format("[{0}]", Me.locAppMeasureUnit.CmTorsionalStiffnessUnit.Symbol)
                Dim springConstant = Me.locPosition.Bearing.GetComponentObject(Of SpringConstant)()
                If springConstant IsNot Nothing Then Me.CmNumEditNL.Text = springConstant.Cm(Me.locAppMeasureUnit.CmTorsionalStiffnessUnit).ToString("0")
        End Select
    End Sub

    Private Sub cbx_statisfy1_3Vrd_CheckedChanged(sender As Object, e As EventArgs)
        ' The checkbox is reached through its CheckBox property, and its state is stored as
        ' Statisfy1_3Vrd.
        Me.locPosition.GeneralStatements.Statisfy1_3Vrd = Me.cbx_statisfy1_3Vrd.CheckBox.Checked
    End Sub

    Private Sub ElementSortingCombobox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ElementSortingCombobox.SelectedIndexChanged
        Dim locValueListItem = CType(Me.ElementSortingCombobox.SelectedItem, SellaVia.ValueListItem)
        Me.locPosition.GeneralStatements.ElementSorting = CType(locValueListItem.Value, ElementSorting)
    End Sub

    Private Sub CultureChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Resources are read from the resource set of this form's runtime type and applied to the
        ' tab pages, group boxes and buttons for the language service's culture.
        Dim resources As New System.ComponentModel.ComponentResourceManager(Me.GetType())

        m_LanguageService.ApplyResources(resources, CommonTabPage, m_LanguageService.Culture, True)
        m_LanguageService.ApplyResources(resources, GeometryTabPage, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, GeometryGroupBox, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, GeometryBackButton, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, GeometryContinueButton, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, LoadsTabPage, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, LoadsGroupBox, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, LoadsBackButton, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, LoadsContinueButton, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, CalculationButton, m_LanguageService.Culture, False)
        m_LanguageService.ApplyResources(resources, ReceivePositionButton, m_LanguageService.Culture, False)

        ' The combo lists hold translated texts, so they are rebuilt after the resources are
        ' applied.
        Me.FillCutOptimizingComboBox(True)

        Me.FillElementSortingComboBox(True)

        Me.FillFireProtectionComboBox()

        Me.FillTypeOfSlabComboBox(True)

    End Sub

    Public Sub OnPlusServiceChanged(sender As Object, e As PropertyChangedEventArgs)

        ' "IsUnlock" always hides the sorting panel, while "IsActive" shows it exactly when
        ' m_plusService is enabled.
        Select Case e.PropertyName
            Case "IsUnlock"
                SortingPanel.Visible = False
            Case "IsActive"
                SortingPanel.Visible = m_plusService.Enabled
        End Select

    End Sub

    Private Sub CustomFitAtLoggiaSidesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CustomFitAtLoggiaSidesCheckBox.CheckedChanged
        Me.locPosition.GeneralStatements.UsableElements.CustomFitAtLoggiaSides = Me.CustomFitAtLoggiaSidesCheckBox.Checked
    End Sub


    ''' <summary>
    ''' Returns True when the position's design code equals any argument, ignoring case under the
    ''' invariant culture; once a match is found, result stays True. No arguments give False. For
    ''' example, design code "b" with arguments "A" and "B" returns True.
    ''' </summary>
    Private Function IsDesignCode(ParamArray designCodes() As String) As Boolean
        Dim result = False
        For Each item In designCodes
            Dim compare = String.Equals(Me.locPosition.GeneralStatements.DesignCode, item, StringComparison.InvariantCultureIgnoreCase)
            result = If(result, True, compare)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Applies the same test to the geometry case name.
    ''' </summary>
    Private Function IsGeometryCase(ParamArray geometrieCases() As String) As Boolean
        Dim result = False
        For Each item In geometrieCases
            Dim compare = String.Equals(Me.locPosition.Geometry.GeometryCase, item, StringComparison.InvariantCultureIgnoreCase)
            result = If(result, True, compare)
        Next
        Return result
    End Function

End Class
