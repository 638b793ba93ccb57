' Builds the position input form. The constructor attaches the form to the application's view
' controller and takes the controller's model as its HitPosition. It then creates the sub-input
' forms and their validating managers, fills the design code box with the enabled codes, and
' subscribes to validation, measure unit, language and plus service events. RestoreFormValues
' copies a stored position back into the controls: it first refills the code-dependent lists
' through DesignCodeChanged, then matches each stored concrete, slab type, cutting type, fire
' protection and sorting value to a list item, with a fallback when nothing matches.
' ReceivePositionButton adds the position to the structure data or, after a Yes, replaces the
' element with the same text.
Option Strict On

Imports SellaVia.Data
Imports SellaVia.Common
Imports HIT.Views
Imports SellaVia.Globalization
Imports SellaVia.Kernel
Imports SellaVia.Log
Imports System.Windows.Forms
Imports SellaVia.Exception
Imports HIT.Project
Imports Citrix.TerminalServices.Config
Imports HIT.Contract
Imports System.ComponentModel
Imports HIT.Services


Partial Public Class frmInput
    Inherits System.Windows.Forms.Form
    Implements IDataSelectedElementHandling
    Implements IView
    Implements IAllControlsValidating

    Private mFireProtectionFilter As FireProtectionFilter = FireProtectionFilter.GetInstance
    Private mSlabTypeFilter As SlabTypeFilter = SlabTypeFilter.GetInstance
    Private mCuttingTypeFilter As CuttingTypeFilter = CuttingTypeFilter.GetInstance
    Private mElementSortingFilter As ElementSortingFilter = HIT.Project.ElementSortingFilter.GetInstance
    Private WithEvents _TabCalculationButton As Button = Nothing

    Private WithEvents specialElementsTabPage As TabPage = Nothing

    Private mSetDefaultValues As Boolean = False

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' The check box sits inside a composite control, so its CheckedChanged event is wired here
        ' with AddHandler instead of a Handles clause.
        AddHandler Me.cbx_statisfy1_3Vrd.CheckBox.CheckedChanged, AddressOf cbx_statisfy1_3Vrd_CheckedChanged

        ' The unit text of both concrete labels starts empty. DesignCodeChanged later sets it to
        ' "[psi]" only for the "US HIT2" code.
        Me.ConcreteSlabLabel.TextMeasure = String.Empty
        Me.ConcreteSlabLabel.TextNotation = String.Empty
        Me.ConcreteSlabLabel.TextIndex = String.Empty

        Me.ConcreteLabel.TextMeasure = String.Empty
        Me.ConcreteLabel.TextNotation = String.Empty
        Me.ConcreteLabel.TextIndex = String.Empty

        ' The form registers with the shared view controller and works on the controller's model,
        ' so every later write to locPosition goes into that model.
        ViewController = CType(ApplicationServices.GetInstance().GetService(GetType(IViewController)), IViewController)
        ViewController.Attach(Me)
        locPosition = CType(ViewController.Model, HitPosition)

        locPosition.Position = "1"

        ' The sub-forms must exist before InitValidatingManager runs at the end of the
        ' constructor, because it hands each of them to its own validating manager.
        wHhitInput = New frmHhitInput
        wGeoSlab = New frmGeoSlabInput
        wNoseInput = New frmNose
        wBearing = New frmBearing
        specialElements = New frmSpecialElements
        wLoads = New frmLoads
        wPSF = New frmPartialSafetyFactors

        mWorkPlaceManage = Me.ViewController

        ' New structure components take this position as their specification.
        StructureComponent.SpecificationForNewPosition = locPosition

        _Calculation = CType(ApplicationServices.GetInstance().GetService(GetType(ICalculation)), ICalculation)

        PlusService = ApplicationServices.getSingletonService(Of IPlusService)()

        ' In member balcony system mode the user cannot pick the design code, either concrete or
        ' receive the position.
        DesignCodeComboBox.Enabled = Not IsMBControled
        ConcreteComboBox.Enabled = Not IsMBControled
        ConcreteSlabComboBox.Enabled = Not IsMBControled

        ReceivePositionButton.Enabled = Not IsMBControled

        _ValidatingController = CType(ApplicationServices.GetInstance().GetService(GetType(IValidatingController)), IValidatingController)
        If Not _ValidatingController Is Nothing Then
            AddHandler _ValidatingController.MessageListChanged, AddressOf ValidatingController_MessageListChanged
        End If

        ' Keeps Panel2's designed height as the base height, read before any resizing of the
        ' panel.
        Panel2BaseHeight = Panel2.Height

        mDesignCode = CType(ApplicationServices.GetInstance().GetService(GetType(IDesignCodeService)), IDesignCodeService)

        mGeometryCase = CType(ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IGeometryCaseService)), SellaVia.Common.IGeometryCaseService)
        'Store the selected index to get a selection after refilling.
        Dim mVLIndex As Integer = -1
        ' mEnabledCodes counts only enabled codes, so it always equals the combo index the next
        ' added item will get. For example, with codes A (disabled), B and C (current), C goes to
        ' combo index 1 and mVLIndex becomes 1, although mIndex is 2.
        Dim mEnabledCodes As Integer = -1
        For mIndex As Integer = 0 To mDesignCode.AvailableCodes.Count - 1 Step 1
            If CType(mDesignCode.AvailableCodes.Item(mIndex), IDesignCodeEnabled).Enabled Then

                mEnabledCodes += 1 'Verhindern, dass bei einem ComboBoxEintrag Lücken entstehen.

                'Caution, that the image index relates to the position in the imageliste.

                Dim mImageIndex As Integer = 0

                ' The country ID picks the flag's position in the image list. An ID that matches
                ' none of the cases keeps image 0.
                Select Case (CType(mDesignCode.AvailableCodes.Item(mIndex), IDesignCodeEnabled).ContryID)
                    Case "D"
                        mImageIndex = 0
                    Case "NL"
                        mImageIndex = 1
                    Case "PL"
                        mImageIndex = 2
                    Case "CZ"
                        mImageIndex = 3
                    Case "A"
                        mImageIndex = 4
                    Case "CH"
                        mImageIndex = 5
                    Case "GB"
                        mImageIndex = 6
                    Case "S"
                        mImageIndex = 7
                    Case "B"
                        mImageIndex = 8
                    Case "US"
                        mImageIndex = 10
                    Case "EU"
                        mImageIndex = 11
                End Select

                ' The item's Tag holds the code ID. The selection handler and RestoreFormValues
                ' read the ID back from this Tag.
                Me.DesignCodeComboBox.Items.Add(New ImageComboItem(mDesignCode.AvailableCodes.Item(mIndex).ToString, mImageIndex, mDesignCode.AvailableCodes.Item(mIndex).ID))
                If Not mDesignCode.Code Is Nothing Then
                    If mDesignCode.Code.ID = mDesignCode.AvailableCodes.Item(mIndex).ID Then
                        mVLIndex = mEnabledCodes
                    End If
                End If
            End If
        Next mIndex

        ViewController.Model = locPosition

        'Setting the default values on new start.
        If Me.DesignCodeComboBox.Items.Count > 0 Then
            ' The current code is selected when it is listed, otherwise the first item is. The
            ' change from -1 raises DesignCodeComboBox_SelectedIndexChanged, which writes the code
            ' into the service and the model. With no enabled codes the box stays empty.
            If mVLIndex > -1 Then
                Me.DesignCodeComboBox.SelectedIndex = mVLIndex
            Else
                Me.DesignCodeComboBox.SelectedIndex = 0
            End If
        End If

        ' The service is looked up as IMeasureUnitService but used as the HIT measurement service.
        ' RestoreFormValues reads the stiffness unit symbols and conversions from it.
        locAppMeasureUnit = CType(ApplicationServices.GetInstance().GetService(GetType(IMeasureUnitService)), HIT.Project.IHitMeasurementService)
        If Not locAppMeasureUnit Is Nothing Then

            AddHandler locAppMeasureUnit.MeasureUnitChanged, AddressOf locAppMeasureUnit_MeasureUnitChanged

        End If

        ' Culture changes are routed to CultureChanged.
        m_LanguageService = CType(ApplicationServices.GetInstance().GetService(GetType(ILanguageService)), HIT.Contract.ILanguageService)
        If Not m_LanguageService Is Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf Me.CultureChanged
        End If

        ' Add any initialization after the InitializeComponent() call.
        InitValidatingManager()

    End Sub

    ''' <summary>
    ''' Me.New runs the whole setup first. mData is set only by this constructor, and
    ''' ReceivePositionButton_Click depends on it.
    ''' </summary>
    Public Sub New(ByVal Data As StructureData)
        Me.New()
        mData = Data
    End Sub


    ''' <summary>
    ''' Dieser Textbox wurde eine Position übergeben!
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub DataSelectedElementChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanged

        Return

    End Sub

    ''' <summary>
    ''' Dieser Textbox wird eine Position entzogen!
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub DataSelectedElementChanging(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanging

        Return

    End Sub

    ''' <summary>
    ''' Runs when the position's concrete name matches no item of the concrete box. For the "CZ"
    ''' code the old name maps to an index in the code's concrete list, for example "B55" to 6. Any
    ''' other name, and every other code, maps to 0. That concrete is put into the model and the
    ''' box, and then a warning shows the old and the new name.
    ''' </summary>
    Private Sub ConcreteNameNotFound()
        Dim mConcreteOld As Concrete = locPosition.GeneralStatements.Concrete
        Dim mConcreteNew As Concrete = locPosition.GeneralStatements.Concrete
        Dim lDesignCode As DesignCode = CType(mDesignCode.Code, DesignCode)
        Dim mIndexOld As Integer = 0

        If locPosition.GeneralStatements.DesignCode = "CZ" Then

            Select Case mConcreteOld.Name.Trim

                Case "B20"
                    mIndexOld = 0
                Case "B25"
                    mIndexOld = 1
                Case "B30"
                    mIndexOld = 2
                Case "B35"
                    mIndexOld = 3
                Case "B40"
                    mIndexOld = 4
                Case "B45"
                    mIndexOld = 5
                Case "B50", "B55", "B60"
                    mIndexOld = 6
                Case Else
                    mIndexOld = 0
            End Select
        Else
            mIndexOld = 0
        End If

        ' The code's concrete list must hold more entries than the chosen index. "B50" to "B60"
        ' need at least seven.
        mConcreteNew = lDesignCode.Concrete(mIndexOld)

        locPosition.GeneralStatements.Concrete = mConcreteNew
        ' Keeps the box in step with the concrete just written to the model.
        Me.ConcreteComboBox.SelectedIndex = mIndexOld

        MessageBox.Show(String.Format(My.Resources.TheConcrete0WasNotFoundInTheListOfConcreteStrengthClasses, mConcreteOld.Name, mConcreteNew.Name), My.Resources.Warning, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)

    End Sub

    Private Sub RestoreFormValues()
        ' Layout stays suspended while the controls are filled, and ResumeLayout(True) at the end
        ' lays them out once.
        Me.SuspendLayout()

        Me.PositionTextBox.Text = locPosition.Text
        Me.CommentTextBox.Text = locPosition.Comment



        Me.CountNumEdit.Value = locPosition.Count
        ' The dependent lists must be refilled for the stored code before any of them is
        ' searched below. A refill selects the code's default concretes, which writes them into
        ' the position, so the position's own are kept here and put back after the refills.
        Dim concrete As Concrete = locPosition.GeneralStatements.Concrete, concreteSlab As Concrete = locPosition.GeneralStatements.ConcreteSlab
        If mDesignCode.Code.ID <> locPosition.GeneralStatements.DesignCode Then
            mDesignCode.SetCodeAsString(locPosition.GeneralStatements.DesignCode)
            Me.DesignCodeChanged()
        End If
        ' The design code box shows the position's code.
        Me.DesignCodeComboBox.SelectedIndex = Me.DesignCodeComboBox.Items.Cast(Of ImageComboItem)().ToList().FindIndex(Function(item) item.Tag.ToString() = mDesignCode.Code.ID)

        ' Or evaluates both operands. The lists are refilled when the concrete box is still empty,
        ' for example when the stored code already matched the service, and always in member
        ' balcony mode. In that mode FillConcreteComboBox skips the code default and looks for the
        ' model's concrete instead.
        If Me.ConcreteComboBox.Items.Count = 0 Or ProgramProperties.ProgramMode = EProgramMode.MemberBalconySystem Then
            Me.DesignCodeChanged()
        End If
        ' Puts back the concretes saved before the refills, so the searches below look for the
        ' stored names.
        locPosition.GeneralStatements.Concrete = concrete
        locPosition.GeneralStatements.ConcreteSlab = concreteSlab

        ' The geometry case service is brought in line with the stored case in the same way, and
        ' GeometryCaseChanged then refills the panels and the slab type list.
        If mGeometryCase.GeometryCase.ID <> locPosition.Geometry.GeometryCase Then
            mGeometryCase.SetGeometryCaseAsString(locPosition.Geometry.GeometryCase)
            GeometryCaseChanged()
        End If

        Dim IndexFound As Integer = -1

        ' Items are matched by their display text against the concrete name, and the first match
        ' wins.
        For iCounter As Integer = 0 To Me.ConcreteComboBox.Items.Count - 1 Step 1
            If locPosition.GeneralStatements.Concrete.Name = ConcreteComboBox.Items.Item(iCounter).ToString Then
                IndexFound = iCounter
                Exit For
            End If
        Next

        ' With no match, ConcreteNameNotFound picks a replacement and warns the user.
        If IndexFound > -1 Then
            Me.ConcreteComboBox.SelectedIndex = IndexFound
        Else
            ConcreteNameNotFound()
        End If

        IndexFound = -1

        For iCounter As Integer = 0 To Me.ConcreteSlabComboBox.Items.Count - 1 Step 1
            If locPosition.GeneralStatements.ConcreteSlab.Name = ConcreteSlabComboBox.Items(iCounter).ToString Then
                IndexFound = iCounter
                Exit For
            End If
        Next

        ' Unlike the concrete, an unmatched slab concrete falls back to the first item without a
        ' warning.
        If IndexFound > -1 Then
            Me.ConcreteSlabComboBox.SelectedIndex = IndexFound
        Else
            IndexFound = 0
            If Me.ConcreteSlabComboBox.Items.Count > 0 Then
                Me.ConcreteSlabComboBox.SelectedIndex = IndexFound
                ' An unchanged index raises no SelectedIndexChanged, so the model is set here too.
                locPosition.GeneralStatements.ConcreteSlab = CType(Me.ConcreteSlabComboBox.SelectedItem, Project.Concrete)
            End If
        End If


        Me.SetFireProtectionTypeIndex()

        ' The list is searched only when the selected item's value differs from the stored slab
        ' type. Values are compared as integers.
        If CInt(CType(TypeOfSlabComboBox.SelectedItem, SellaVia.ValueListItem).Value) <> locPosition.GeneralStatements.SlabType Then
            Dim notFound As Boolean = True
            For mIndex As Integer = 0 To Me.TypeOfSlabComboBox.Items.Count - 1 Step 1
                If CInt(CType(Me.TypeOfSlabComboBox.Items(mIndex), SellaVia.ValueListItem).Value) = locPosition.GeneralStatements.SlabType Then
                    Me.TypeOfSlabComboBox.SelectedIndex = mIndex
                    notFound = False
                    Exit For
                End If
            Next mIndex

            ' notFound stays True when no item matched. The form then shows the first entry and
            ' the model is reset to PrefabricatedSlab.
            If notFound AndAlso Me.TypeOfSlabComboBox.Items.Count > 0 Then
                Me.TypeOfSlabComboBox.SelectedIndex = 0
                locPosition.GeneralStatements.SlabType = SlabType.PrefabricatedSlab
            End If
        End If
        ' Works like the slab type search, applied to the cutting type.
        If CInt(CType(Me.CutOptimizingComboBox.SelectedItem, SellaVia.ValueListItem).Value) <> locPosition.GeneralStatements.CuttingType Then

            Dim notFound As Boolean = True

            For mIndex As Integer = 0 To Me.CutOptimizingComboBox.Items.Count - 1 Step 1
                If CInt(CType(Me.CutOptimizingComboBox.Items(mIndex), SellaVia.ValueListItem).Value) = locPosition.GeneralStatements.CuttingType Then
                    Me.CutOptimizingComboBox.SelectedIndex = mIndex
                    notFound = False
                    Exit For
                End If
            Next mIndex

            ' Same fallback as for the slab type, with the model reset to I_MeterElements.
            If notFound AndAlso Me.CutOptimizingComboBox.Items.Count > 0 Then
                Me.CutOptimizingComboBox.SelectedIndex = 0
                locPosition.GeneralStatements.CuttingType = Project.CuttingType.I_MeterElements
            End If

        End If

        ' Each radio button mirrors one waste optimization value. Any other value leaves both
        ' unchecked.
        ElemensCustomFitRadioButton.Checked = (locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization.Equals(EElementsCuttingWasteOptimization.CustomFit))
        ElementsEndlessRadioButton.Checked = (locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization.Equals(EElementsCuttingWasteOptimization.Endless))

        ' The element size boxes are loaded only for CustomFit. Otherwise they are disabled and
        ' keep their current check state.
        If locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization.Equals(EElementsCuttingWasteOptimization.CustomFit) Then
            Elements100cmCheckBox.Checked = locPosition.GeneralStatements.UsableElements.Elements100cm
            Elements50cmCheckBox.Checked = locPosition.GeneralStatements.UsableElements.Elements50cm
            Elements25cmCheckBox.Checked = locPosition.GeneralStatements.UsableElements.Elements25cm
            ElementsInfillsCheckBox.Checked = locPosition.GeneralStatements.UsableElements.ElementsInfills
        Else
            Elements100cmCheckBox.Enabled = False
            Elements50cmCheckBox.Enabled = False
            Elements25cmCheckBox.Enabled = False
            ElementsInfillsCheckBox.Enabled = False
        End If

        ' The loggia sides option is shown only for Endless elements in geometry "Case3", but its
        ' check state is always loaded.
        CustomFitAtLoggiaSidesCheckBox.Visible = (locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization.Equals(EElementsCuttingWasteOptimization.Endless)) AndAlso (locPosition.Geometry.GeometryCase = "Case3")
        CustomFitAtLoggiaSidesCheckBox.Checked = locPosition.GeneralStatements.UsableElements.CustomFitAtLoggiaSides

        Case3PreselectionContainerPanel.Visible = False

        ' Both stiffness labels show the current unit symbol in brackets, for example the symbol x
        ' becomes "[x]".
        Me.CvzIndexLabel.TextMeasure = String.Format("[{0}]", Me.locAppMeasureUnit.CvzSpringStiffnessUnit.Symbol)
        Me.CmIndexLabel.TextMeasure = String.Format("[{0}]", Me.locAppMeasureUnit.CmTorsionalStiffnessUnit.Symbol)

        ' The spring constant comes from the bearing. When there is none, the radio buttons and
        ' the two texts keep their values. Both stiffnesses are converted to the current units and
        ' shown without decimals.
        Dim mSoilConstant As SpringConstant = CType(locPosition.Bearing.GetComponent(Of SpringConstant), SpringConstant)
        If Not mSoilConstant Is Nothing Then
            SpringConstantDefaultRadioButton.Checked = mSoilConstant.DefaultValues
            SpringConstantFreeRadioButton.Checked = Not mSoilConstant.DefaultValues
            CvzNumEditNL.Text = mSoilConstant.Cvz(Me.locAppMeasureUnit.CvzSpringStiffnessUnit).ToString("0")
            CmNumEditNL.Text = mSoilConstant.Cm(Me.locAppMeasureUnit.CmTorsionalStiffnessUnit).ToString("0")
        End If


        chkbxArrangeInfills.Checked = locPosition.GeneralStatements.ArrangeInfillsBetweenBearings
        chkbxUseEdgeInfills.Checked = locPosition.GeneralStatements.UseEdgeInfills
        cbx_statisfy1_3Vrd.CheckBox.Checked = locPosition.GeneralStatements.Statisfy1_3Vrd

        ' Edge infills can be chosen only while arranging infills is visible and checked.
        chkbxUseEdgeInfills.Enabled = chkbxArrangeInfills.Visible AndAlso chkbxArrangeInfills.Checked
        ' The model holds the utilization as a fraction and the box shows percent, so 0.95 is
        ' shown as 95.
        MaxUtilizationIndexLabelNumEditNL.Value = locPosition.GeneralStatements.MaximumUtilization * 100

        Me.SetElementSortingIndex()

        Me.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Searches the list only when the selection differs from the stored fire protection. An
    ''' unmatched value selects the first item, and unlike the slab type search the model is left
    ''' unchanged.
    ''' </summary>
    Private Sub SetFireProtectionTypeIndex()
        If CInt(CType(Me.FireProtectionComboBox.SelectedItem, SellaVia.ValueListItem).Value) <> locPosition.GeneralStatements.FireProtection Then
            Dim notFound As Boolean = True
            For mIndex As Integer = 0 To FireProtectionComboBox.Items.Count - 1 Step 1
                If CInt(CType(Me.FireProtectionComboBox.Items(mIndex), SellaVia.ValueListItem).Value) = locPosition.GeneralStatements.FireProtection Then
                    Me.FireProtectionComboBox.SelectedIndex = mIndex
                    notFound = False
                    Exit For
                End If
            Next mIndex
            If notFound Then
                Me.FireProtectionComboBox.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' The loop does not stop at a match, so the last matching item is selected. With no match the
    ''' selection stays as it is.
    ''' </summary>
    Private Sub SetElementSortingIndex()

        For i As Integer = 0 To Me.ElementSortingCombobox.Items.Count - 1 Step 1
            If CType(CType(Me.ElementSortingCombobox.Items(i), SellaVia.ValueListItem).Value, ElementSorting) = locPosition.GeneralStatements.ElementSorting Then
                Me.ElementSortingCombobox.SelectedIndex = i
            End If
        Next

    End Sub

    Private Sub ReceivePositionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReceivePositionButton.Click
        ' The lookup uses the text box's text. A matching element is replaced only after Yes, and
        ' No leaves the data unchanged. Without a match the position is added.
        Dim existingElement As SellaVia.Data.StructureElement = mData.CurrentComponentContains(PositionTextBox.Text)
        If Not existingElement Is Nothing Then

            If MessageBox.Show(My.Resources.InputResources.PositionExists, My.Resources.InputResources.InfoText, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                mData.ReplaceElement(existingElement, locPosition, True)
            End If

        Else
            mData.AddElement(locPosition)

        End If
    End Sub

    Private Sub frmInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles Me.Load

    End Sub

    ''' <summary>
    ''' Each manager pairs this form with one sub-form created in the constructor, so this must run
    ''' after those forms exist. The general input manager takes only the form.
    ''' </summary>
    Private Sub InitValidatingManager()

        ' Anmerkung: jeder ValidatingManager wird automatisch im Konstruktor zur Managementliste hinzugefügt!
        Dim lManagerGeneralInput As New ValidatingManagerGeneralInput(Me)
        Dim lManagerHhitInput As New ValidatingManagerHhitInput(Me, wHhitInput)

        Dim lManagerGeoSlabInput As New ValidatingManagerGeoSlabInput(Me, wGeoSlab)
        Dim lManagerNoseInput As New ValidatingManagerNose(Me, wNoseInput)
        Dim lManagerBearing As New ValidatingManagerBearing(Me, wBearing)

        Dim lManagerLoads As New ValidatingManagerLoads(Me, wLoads)
        Dim lManagerPSF As New ValidatingManagerPartialSafetyFactors(Me, wPSF)

    End Sub

    Private Sub DesignCodeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles DesignCodeComboBox.SelectedIndexChanged
        Try

            ' The selected item's Tag is the code ID. The service is set from it, and the
            ' controller's model then gets the ID the service reports. Any exception is shown in
            ' an error box under the product name.
            mDesignCode.SetCodeAsString(CType(DesignCodeComboBox.SelectedItem, ImageComboItem).Tag.ToString)
            CType(CType(Me.ViewController, IController).Model, HitPosition).GeneralStatements.DesignCode = mDesignCode.Code.ID

        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Properties"

    ''' <summary>
    ''' The setter moves the PropertyChanged handler from the old service to the new one, so at most
    ''' one subscription exists. A non-null value must implement INotifyPropertyChanged, or the cast
    ''' throws. Nothing only unsubscribes.
    ''' </summary>
    Private Property PlusService As IPlusService
        Set(value As IPlusService)
            If PlusService IsNot Nothing Then
                RemoveHandler CType(PlusService, INotifyPropertyChanged).PropertyChanged, AddressOf OnPlusServiceChanged
            End If
            m_plusService = value
            If PlusService IsNot Nothing Then
                AddHandler CType(PlusService, INotifyPropertyChanged).PropertyChanged, AddressOf OnPlusServiceChanged
            End If
        End Set
        Get
            Return m_plusService
        End Get
    End Property


    ''' <summary>
    ''' True in member balcony system mode. It disables the code and concrete inputs and stops
    ''' FillConcreteComboBox from applying the code default.
    ''' </summary>
    Protected ReadOnly Property IsMBControled() As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.MemberBalconySystem
        End Get
    End Property

#End Region

#Region "Designcode, Concrete and Geometrycase"
    ''' <summary>
    ''' Verarbeitung der Settings bei Wechsel der Designcodes.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DesignCodeChanged()

        'Alle Designcode abhängigen ComboBoxes müssenm neu gefüllt werden.

        Me.FillConcreteComboBox(True)
        ' Both concrete lists are refilled with their code defaults, and the other lists keep
        ' matching the model's values where they can.
        Me.FillConcreteSlabComboBox(True)
        Me.FillFireProtectionComboBox()
        Me.FillTypeOfSlabComboBox(False)
        Me.FillCutOptimizingComboBox(False)
        Me.FillElementSortingComboBox(False)

        ' The code ID is written only after all lists are refilled, and before the input panels
        ' and default values are set up for it.
        Me.locPosition.GeneralStatements.DesignCode = mDesignCode.Code.ID

        ' Die V-Variablen auf Standard Werte stellen.
        Me.FillInputsPanels()

        Me.SetDefaultValues()

        ' Only the exact ID "US HIT2" shows psi on the concrete labels, and every other code
        ' clears the unit text.
        If locPosition.GeneralStatements.DesignCode = "US HIT2" Then
            ConcreteSlabLabel.TextMeasure = "[psi]"
            ConcreteLabel.TextMeasure = "[psi]"
        Else
            ConcreteSlabLabel.TextMeasure = String.Empty
            ConcreteLabel.TextMeasure = String.Empty
        End If

    End Sub

    ''' <summary>
    ''' Verarbeitung der Settings bei Wechsel des geometrical case.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GeometryCaseChanged()

        ' The model takes the service's case ID first, so the panel and list refills see the new
        ' case.
        locPosition.Geometry.GeometryCase = mGeometryCase.GeometryCase.ID

        Me.FillInputsPanels()

        Me.FillTypeOfSlabComboBox(False)

        Select Case locPosition.GeneralStatements.DesignCode


            ' The fire protection list is refilled only for the code IDs listed here. Every other
            ' code keeps its current list.
            Case "DIN 1045-1 HIT2", "SIA 262 HIT2", "CZ HIT2", "BS HIT2", "SWE HIT2", _
        "BEL HIT2", "CZ EC2 HIT2", "SWE EC2 HIT2", "EC2 CZ HIT2", "PL HIT2", "NL HIT2", "A HIT2", "ETA HIT2", "US HIT2"

                Me.FillFireProtectionComboBox()
        End Select

    End Sub


    ''' <summary>
    ''' Clears the box and fills it with the current code's concretes. When setDefaultValue is True
    ''' outside member balcony mode, the code's balcony default name is selected. Otherwise the
    ''' model's concrete name is selected. If neither is found, index 0 is used, so the code must
    ''' list at least one concrete.
    ''' </summary>
    Private Sub FillConcreteComboBox(Optional ByVal setDefaultValue As Boolean = False)
        Dim defaultValueSet As Boolean = False

        ConcreteComboBox.Items.Clear()

        Dim lDesignCode As DesignCode = CType(mDesignCode.Code, DesignCode)

        For ii As Integer = 0 To lDesignCode.Concrete.Count - 1 Step 1
            Me.ConcreteComboBox.Items.Add(lDesignCode.Concrete.Item(ii))
        Next

        ' In member balcony mode a default request falls through to the ElseIf branch and matches
        ' the model's concrete instead.
        If setDefaultValue AndAlso Not IsMBControled Then ' Standardwert einstellen

            For ii As Integer = 0 To lDesignCode.Concrete.Count - 1 Step 1
                If lDesignCode.Concrete(ii).Name = lDesignCode.ConcreteBalconyDefault Then
                    Me.ConcreteComboBox.SelectedIndex = ii
                    defaultValueSet = True
                    Exit For
                End If
            Next
        ElseIf Not locPosition.GeneralStatements.Concrete Is Nothing Then
            For ii As Integer = 0 To lDesignCode.Concrete.Count - 1 Step 1
                If lDesignCode.Concrete(ii).Name = locPosition.GeneralStatements.Concrete.Name Then
                    Me.ConcreteComboBox.SelectedIndex = ii
                    defaultValueSet = True
                    Exit For
                End If
            Next
        End If
        If Not defaultValueSet Then
            ConcreteComboBox.SelectedIndex = 0
        End If
    End Sub

#End Region


End Class
