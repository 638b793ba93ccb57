' Edits the three parameter sets (Top, Slab, Bottom) of the SpringConstant held by the bearing of
' the currently viewed position, and shows the resulting Cvz and Cm stiffness. The constructor
' resolves that object and the unit and name services. Load copies each set's values into the edit
' fields and radio buttons, converted into the user's units. Each field's Validating handler
' writes the typed value straight back into the matching set and recalculates the results. A
' failure flags the field through ErrorProvider1 and cancels the focus change, and the Validated
' handler wired to every NumEditNL clears that flag.
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Windows
Imports HIT.Project
Public Class frmSpringConstantWizard

    ''' <summary>
    ''' The spring constant being edited. Every handler reads from and writes into this object
    ''' directly, so changes take effect as each field validates, not when OK is pressed.
    ''' </summary>
    Dim _SC As SpringConstant = Nothing
    ''' <summary>
    ''' Supplies the units and formats for display and input. The same unit is used when a value is
    ''' shown and when it is written back, so a value round-trips unchanged.
    ''' </summary>
    Private locAppMeasureUnit As IHitMeasurementService
    ''' <summary>
    ''' Resolves the notation and index text for the Cvz and Cm result labels.
    ''' </summary>
    Private TVName As HIT.Contract.ITVName


    ''' <summary>
    ''' Shows the form modally. The result is OK when OkButton is clicked.
    ''' </summary>
    Public Function Display() As System.Windows.Forms.DialogResult
        Return Me.ShowDialog()
    End Function

    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, because it walks the controls that call creates.
        SetControls_Validated(Me)
        ' CType throws if the view controller's model is not a HitPosition.
        Dim currentPosition As HitPosition = CType(CType(HIT.Services.ApplicationServices.GetInstance.GetService(GetType(IViewController)), IViewController).Model, HitPosition)
        _SC = CType(currentPosition.Bearing.GetComponent(Of SpringConstant)(), SpringConstant)
        ' The service is requested under IMeasureUnitService but used as IHitMeasurementService,
        ' so the registered instance must implement both.
        locAppMeasureUnit = CType(HIT.Services.ApplicationServices.GetInstance.GetService(GetType(IMeasureUnitService)), IHitMeasurementService)
        TVName = CType(HIT.Services.ApplicationServices.GetInstance.GetService(GetType(HIT.Contract.ITVName)), HIT.Contract.ITVName)
    End Sub

    Private Sub frmSpringConstantWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Every length field uses SlabLinearUnit and that unit's format string. The validating
        ' handlers pass the same unit when writing back.
        hTopNumEditNL.Text = _SC.CalcValuesTop.l(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        ' Builds the bracketed unit symbol once; the other length labels copy this text.
        hTopIndexLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        bTopNumEditNL.Text = _SC.CalcValuesTop.b(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        bTopIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        dTopNumEditNL.Text = _SC.CalcValuesTop.d(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        dTopIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        ' The format "0.####" shows up to four decimals, e.g. 30000.12345 becomes "30000.1235" and
        ' 31000 stays "31000".
        ETopNumEditNL.Text = _SC.CalcValuesTop.E(locAppMeasureUnit.EModulUnit).ToString("0.####")
        ' Setting Checked can raise CheckedChanged. That handler writes Constraint = Not Checked,
        ' which is the same value read here, so loading does not alter the model.
        hingedTopRadioButton.Checked = Not _SC.CalcValuesTop.Constraint
        constrainedTopRadioButton.Checked = _SC.CalcValuesTop.Constraint
        ETopIndexLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.EModulUnit.Symbol)


        hSlabNumEditNL.Text = _SC.CalcValuesSlab.l(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        hSlabIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        bSlabNumEditNL.Text = _SC.CalcValuesSlab.b(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        bSlabIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        dSlabNumEditNL.Text = _SC.CalcValuesSlab.d(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        dSlabIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        ESlabNumEditNL.Text = _SC.CalcValuesSlab.E(locAppMeasureUnit.EModulUnit).ToString("0.####")
        hingedSlabRadioButton.Checked = Not _SC.CalcValuesSlab.Constraint
        constrainedSlabRadioButton.Checked = _SC.CalcValuesSlab.Constraint
        ESlabIndexLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.EModulUnit.Symbol)

        hBottomNumEditNL.Text = _SC.CalcValuesBottom.l(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        hBottomIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        bBottomNumEditNL.Text = _SC.CalcValuesBottom.b(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        bBottomIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        dBottomNumEditNL.Text = _SC.CalcValuesBottom.d(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit))
        dBottomIndexLabel.TextMeasure = hTopIndexLabel.TextMeasure
        EBottomNumEditNL.Text = _SC.CalcValuesBottom.E(locAppMeasureUnit.EModulUnit).ToString("0.####")
        hingedBottomRadioButton.Checked = Not _SC.CalcValuesBottom.Constraint
        constrainedBottomRadioButton.Checked = _SC.CalcValuesBottom.Constraint
        EBottomIndexLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.EModulUnit.Symbol)

        ' The image index labels are cleared so only their designer layout remains.
        HoImageIndexLabel.Text = String.Empty
        HuImageIndexLabel.Text = String.Empty
        doImageIndexLabel.Text = String.Empty
        duImageIndexLabel.Text = String.Empty
        dDImageIndexLabel.Text = String.Empty
        LDImageIndexLabel.Text = String.Empty

        CvzLabel.Text = String.Empty
        ' The label's notation and index come from the name service keyed by "Cvz". Its value text
        ' and unit are left empty because the result appears in CvzResultLabel.
        CvzLabel.TextNotation = TVName.getName("Cvz")
        CvzLabel.TextIndex = TVName.getIndex("Cvz")
        CvzLabel.TextMeasure = String.Empty
        CmLabel.Text = String.Empty
        CmLabel.TextNotation = TVName.getName("Cm")
        CmLabel.TextIndex = TVName.getIndex("Cm")
        CmLabel.TextMeasure = String.Empty

        ' Computes the result labels once for the loaded values.
        RefreshValues()
    End Sub


    ''' <summary>
    ''' Routine sorgt dafür, dass für alle NumEditNL der Routine 
    ''' "NumEditNL_Validated" der EventHandler zugewiesen wird.
    '''</summary>
    Private Sub SetControls_Validated(MainCon As Control)
        Dim aControl As Control

        ' Descends into every child container so that nested NumEditNL controls are found. It does
        ' not descend into a NumEditNL's own children.
        For Each aControl In MainCon.Controls

            If TypeOf aControl Is NumEditNL Then
                AddHandler CType(aControl, NumEditNL).Validated, AddressOf NumEditNL_Validated
            Else
                SetControls_Validated(aControl)
            End If
        Next aControl

    End Sub

    Private Sub RefreshValues()
        ' Cvz is taken from the Bottom set alone and converted from kN_m_m into the user's unit.
        ' The "0" format rounds to a whole number, e.g. 1234.6 shows as "1235".
        Dim cvz As Double = SpringStiffness.Convert(_SC.CalcValuesBottom.GetCvz(), SpringStiffness.kN_m_m, locAppMeasureUnit.CvzSpringStiffnessUnit)
        CvzResultLabel.Text = String.Format("{0} {1}", cvz.ToString("0"), locAppMeasureUnit.CvzSpringStiffnessUnit.Symbol)

        ' Cm sums all three sets in kNm_rad_m before one conversion into the user's torsional
        ' unit.
        Dim cm As Double = TorsionalStiffness.Convert(_SC.CalcValuesTop.GetCm() + _SC.CalcValuesSlab.GetCm + _SC.CalcValuesBottom.GetCm(), TorsionalStiffness.kNm_rad_m, locAppMeasureUnit.CmTorsionalStiffnessUnit)
        CmResultLabel.Text = String.Format("{0} {1}", cm.ToString("0"), locAppMeasureUnit.CmTorsionalStiffnessUnit.Symbol)

    End Sub

    Private Sub NumEditNL_Validated(ByVal sender As Object, ByVal e As EventArgs)
        ' Validated is raised only when Validating was not cancelled, so this clears any earlier
        ' error once the field holds an accepted value.
        ErrorProvider1.SetError(CType(sender, Control), "")
    End Sub
    ''' <summary>
    ''' One handler serves all nine length fields. An identity comparison on sender selects the set
    ''' and property, and each h field writes to l.
    ''' </summary>
    Private Sub hTopNumEditNL_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles hTopNumEditNL.Validating, bTopNumEditNL.Validating, dTopNumEditNL.Validating, _
                                                                                                                       hSlabNumEditNL.Validating, bSlabNumEditNL.Validating, dSlabNumEditNL.Validating,
                                                                                                                       hBottomNumEditNL.Validating, bBottomNumEditNL.Validating, dBottomNumEditNL.Validating
        Try

            If sender Is hTopNumEditNL Then
                ' The control's Value is read as a number in SlabLinearUnit, the unit it was
                ' displayed in.
                _SC.CalcValuesTop.l(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is bTopNumEditNL Then
                _SC.CalcValuesTop.b(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is dTopNumEditNL Then
                _SC.CalcValuesTop.d(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is hSlabNumEditNL Then
                _SC.CalcValuesSlab.l(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is bSlabNumEditNL Then
                _SC.CalcValuesSlab.b(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is dSlabNumEditNL Then
                _SC.CalcValuesSlab.d(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is hBottomNumEditNL Then
                _SC.CalcValuesBottom.l(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is bBottomNumEditNL Then
                _SC.CalcValuesBottom.b(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is dBottomNumEditNL Then
                _SC.CalcValuesBottom.d(locAppMeasureUnit.SlabLinearUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value

            End If

            ' Kept inside the Try, so a failure while recalculating also flags the field.
            RefreshValues()

        Catch ex As Exception
            ' Shows the exception text next to the field. Cancelling keeps the focus in the field
            ' until an accepted value is entered.
            ErrorProvider1.SetError(CType(sender, Control), ex.Message)
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the three E fields, which use EModulUnit.
    ''' </summary>
    Private Sub ETopNumEditNL_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ETopNumEditNL.Validating, ESlabNumEditNL.Validating, EBottomNumEditNL.Validating
        Try

            If sender Is ETopNumEditNL Then
                _SC.CalcValuesTop.E(locAppMeasureUnit.EModulUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is ESlabNumEditNL Then
                _SC.CalcValuesSlab.E(locAppMeasureUnit.EModulUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is EBottomNumEditNL Then
                _SC.CalcValuesBottom.E(locAppMeasureUnit.EModulUnit) = CType(sender, SellaVia.Windows.NumEditNL).Value
            ElseIf sender Is bBottomNumEditNL Then
            End If
            RefreshValues()
        Catch ex As Exception
            ErrorProvider1.SetError(CType(sender, Control), ex.Message)
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Only the hinged buttons are wired here. Constraint is stored as the inverse of the hinged
    ''' button's state, so this code expects a hinged/constrained pair to be mutually exclusive.
    ''' </summary>
    Private Sub hingedTopRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles hingedTopRadioButton.CheckedChanged, hingedSlabRadioButton.CheckedChanged, hingedBottomRadioButton.CheckedChanged
        If sender Is hingedTopRadioButton Then
            _SC.CalcValuesTop.Constraint = Not CType(sender, RadioButton).Checked
        ElseIf sender Is hingedSlabRadioButton Then
            _SC.CalcValuesSlab.Constraint = Not CType(sender, RadioButton).Checked
        ElseIf sender Is hingedBottomRadioButton Then
            _SC.CalcValuesBottom.Constraint = Not CType(sender, RadioButton).Checked
        End If
        RefreshValues()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Sets the dialog result that Display returns. No model values are applied here, because
        ' the validating handlers already wrote them.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
