' Populates the input form's controls from the current position: combo boxes for concrete, fire
' protection, slab type, cutting type, element sorting and a preselection, plus the visibility of
' option controls and the placement of panels and tab pages taken from helper forms. Each combo
' fill method lists the values from a filter or from the design code, then selects the value
' stored in locPosition.GeneralStatements, or falls back to the filter's default. FillInputsPanels
' reads the geometry case and the design code string, shows or hides controls, and moves panels
' returned by GetPanel into container panels. It also moves whole tab pages between a helper
' form's TabControl1 and this form's TabControl1, and keeps each borrowed page in a field.
' SetDefaultValues and SetCoutinueButton then adjust the fire protection selection and each tab's
' continue button once the controls exist.
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Windows
Imports SellaVia.Data
Imports SellaVia.Validating
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts
Imports HIT.Services


Partial Public Class frmInput
    Inherits System.Windows.Forms.Form
    Implements IDataSelectedElementHandling, IView, IAllControlsValidating

#Region "Fields"

#End Region

#Region "Methods"
    ''' <summary>
    ''' Rebuilds the concrete combo from the design code's Concrete list. With setDefaultValue True
    ''' and IsMBControled False it selects the entry whose Name equals ConcreteSlabSiteDefault. In
    ''' every other case it selects the entry whose Name matches the stored ConcreteSlab. If nothing
    ''' matches it falls back to index 0, which needs at least one concrete entry, because setting
    ''' SelectedIndex 0 on an empty combo throws.
    ''' </summary>
    Private Sub FillConcreteSlabComboBox(Optional ByVal setDefaultValue As Boolean = False)
        Dim foundConcreteItem As Boolean = False


        Me.ConcreteSlabComboBox.Items.Clear()
        ' mDesignCode.Code must really be a DesignCode here, otherwise the cast throws
        ' InvalidCastException.
        Dim code As DesignCode = CType(mDesignCode.Code, DesignCode)

        For i As Integer = 0 To code.Concrete.Count - 1
            ConcreteSlabComboBox.Items.Add(code.Concrete(i))
        Next

        ' When setDefaultValue is True but IsMBControled is set, control goes to the Else branch,
        ' so the stored slab concrete wins over the site default.
        If setDefaultValue AndAlso Not IsMBControled Then
            For i As Integer = 0 To code.Concrete.Count - 1

                'get first suitable concrete
                If code.Concrete(i).Name = code.ConcreteSlabSiteDefault Then
                    ConcreteSlabComboBox.SelectedIndex = i
                    foundConcreteItem = True
                    Exit For
                End If
            Next
        Else
            ' A stored ConcreteSlab of Nothing skips the search, and the index-0 fallback below
            ' applies.
            If locPosition.GeneralStatements.ConcreteSlab IsNot Nothing Then
                For i As Integer = 0 To code.Concrete.Count - 1
                    If code.Concrete(i).Name = locPosition.GeneralStatements.ConcreteSlab.Name Then
                        ConcreteSlabComboBox.SelectedIndex = i
                        foundConcreteItem = True
                        Exit For
                    End If
                Next
            End If
        End If

        If Not foundConcreteItem Then
            ConcreteSlabComboBox.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Fills the combo box with allowed values or selects the needed value
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillFireProtectionComboBox()
        Me.FireProtectionComboBox.Items.Clear()
        Dim foundItemText As Boolean = False
        Dim foundItemIndex As Integer = 0
        Dim defaultItemIndex As Integer = 0

        ' Each value in this list adds exactly one combo item, so an index i found in the loop is
        ' both a list index and a combo index.
        Dim list = mFireProtectionFilter.GetList

        For i As Integer = 0 To list.Count - 1
            Dim item As New ValueListItem
            ' The display text is the resource string keyed by the value's Description attribute.
            item.Text = My.Resources.InputResourcesAdvanced.GetString(DescriptionAttribute.GetDescription(list(i)))
            ' For the listed design code strings, any text containing "F90" is replaced: "US HIT2"
            ' gets "REI 120 / 2 h" and every other listed code gets "REI 120". Design codes not
            ' listed here keep the resource text unchanged.
            Select Case locPosition.GeneralStatements.DesignCode
                Case "ETA HIT2"
                    If item.Text.Contains("F90") Then
                        item.Text = "REI 120"
                    End If
                Case "DIN 1045-1 HIT2", "SIA 262 HIT2", "CZ HIT2", "BS HIT2", "SWE HIT2", "BEL HIT2", "CZ EC2 HIT2", "EC2 CZ HIT2", "NL HIT2", "A HIT2"
                    If item.Text.Contains("F90") Then
                        item.Text = "REI 120"
                    End If
                Case "PL HIT2"
                    If item.Text.Contains("F90") Then
                        item.Text = "REI 120"
                    End If
                Case "SWE EC2 HIT2"
                    If item.Text.Contains("F90") Then
                        item.Text = "REI 120"
                    End If
                Case "US HIT2"
                    If item.Text.Contains("F90") Then
                        item.Text = "REI 120 / 2 h"
                    End If
            End Select
            ' The enum value is kept in item.Value, so the selection can be read back whatever
            ' text is shown; SetDefaultValues casts it back to FireProtectionType.
            item.Value = list(i)
            FireProtectionComboBox.Items.Add(item)

            'Check if actual value found in the list of allowed values
            If locPosition.GeneralStatements.FireProtection = list(i) Then
                foundItemText = True
                foundItemIndex = i
            End If
            'Save index of default loading
            If list(i) = mFireProtectionFilter.DefaultValue Then
                defaultItemIndex = i
            End If
        Next

        ' Example: list [A, B, C] with default A. A stored C selects index 2, and a stored value
        ' not in the list selects index 0. If the default is not in the list either,
        ' defaultItemIndex stays 0, and an empty list makes this assignment throw.
        If foundItemText Then
            FireProtectionComboBox.SelectedIndex = foundItemIndex
        Else
            FireProtectionComboBox.SelectedIndex = defaultItemIndex
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds only when refresh is True or when the filter's count differs from the combo's item
    ''' count. With refresh False and an equal count, the items and the selection are left as they
    ''' are, even if the values themselves have changed.
    ''' </summary>
    Private Sub FillTypeOfSlabComboBox(Optional ByVal refresh As Boolean = False)
        Dim list = mSlabTypeFilter.GetList
        If refresh Or (list.Count <> TypeOfSlabComboBox.Items.Count) Then
            Dim foundItemText As Boolean = False
            Dim foundItemIndex As Int32 = 0
            Dim defaultItemIndex As Int32 = 0
            Dim item As ValueListItem

            TypeOfSlabComboBox.Items.Clear()

            For i As Int32 = 0 To list.Count - 1
                item = New ValueListItem
                item.Text = My.Resources.InputResourcesAdvanced.GetString(DescriptionAttribute.GetDescription(list(i)))
                item.Value = list(i)

                TypeOfSlabComboBox.Items.Add(item)

                'Check if actual value found in the list of allowed values
                If locPosition.GeneralStatements.SlabType = list(i) Then
                    foundItemText = True
                    foundItemIndex = i
                End If
                'Save index of default loading
                If list(i) = mSlabTypeFilter.DefaultValue Then
                    defaultItemIndex = i
                End If
            Next

            If foundItemText Then
                TypeOfSlabComboBox.SelectedIndex = foundItemIndex
            Else
                TypeOfSlabComboBox.SelectedIndex = defaultItemIndex
            End If
        End If


        ' The enabled state is set on every call, outside the rebuild check, so the slab type
        ' stays locked for "US HIT2" even when no rebuild happens.
        If locPosition.GeneralStatements.DesignCode = "US HIT2" Then
            TypeOfSlabComboBox.Enabled = False
        Else
            TypeOfSlabComboBox.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Uses the same count check and stored, default or index-0 selection as
    ''' FillTypeOfSlabComboBox, reading and matching GeneralStatements.CuttingType.
    ''' </summary>
    Private Sub FillCutOptimizingComboBox(Optional ByVal refresh As Boolean = False)

        Dim list = mCuttingTypeFilter.GetList
        If refresh Or (list.Count <> CutOptimizingComboBox.Items.Count) Then
            Dim foundItemText As Boolean = False
            Dim foundItemIndex As Int32 = 0
            Dim defaultItemIndex As Int32 = 0

            CutOptimizingComboBox.Items.Clear()

            For i As Int32 = 0 To list.Count - 1
                Dim item As New ValueListItem
                item.Text = My.Resources.InputResourcesAdvanced.GetString(DescriptionAttribute.GetDescription(list(i)))
                item.Value = list(i)

                CutOptimizingComboBox.Items.Add(item)

                'Check if actual value found in the list of allowed values
                If locPosition.GeneralStatements.CuttingType = list(i) Then
                    foundItemText = True
                    foundItemIndex = i
                End If
                'Save index of default loading
                If list(i) = mCuttingTypeFilter.DefaultValue Then
                    defaultItemIndex = i
                End If
            Next

            If foundItemText Then
                CutOptimizingComboBox.SelectedIndex = foundItemIndex
            Else
                CutOptimizingComboBox.SelectedIndex = defaultItemIndex
            End If

        End If
    End Sub

    ''' <summary>
    ''' Uses the same count check and selection rules as the other filter-based combos, applied to
    ''' GeneralStatements.ElementSorting.
    ''' </summary>
    Private Sub FillElementSortingComboBox(Optional ByVal refresh As Boolean = False)

        Dim list = mElementSortingFilter.GetList
        If refresh Or (list.Count <> ElementSortingCombobox.Items.Count) Then
            Dim foundItemText As Boolean = False
            Dim foundItemIndex As Int32 = 0
            Dim defaultItemIndex As Int32 = 0

            ElementSortingCombobox.Items.Clear()

            For i As Int32 = 0 To list.Count - 1
                Dim item As New ValueListItem
                item.Text = My.Resources.InputResourcesAdvanced.GetString(DescriptionAttribute.GetDescription(list(i)))
                item.Value = list(i)

                ElementSortingCombobox.Items.Add(item)

                'Check if actual value found in the list of allowed values
                If locPosition.GeneralStatements.ElementSorting = list(i) Then
                    foundItemText = True
                    foundItemIndex = i
                End If
                'Save index of default loading
                If list(i) = mElementSortingFilter.DefaultValue Then
                    defaultItemIndex = i
                End If
            Next

            If foundItemText Then
                ElementSortingCombobox.SelectedIndex = foundItemIndex
            Else
                ElementSortingCombobox.SelectedIndex = defaultItemIndex
            End If

        End If
    End Sub

    ''' <summary>
    ''' The Obsolete attribute makes the compiler warn at each call site. The two choices are built
    ''' locally rather than taken from a filter.
    ''' </summary>
    <System.Obsolete()> _
    Private Sub FillCase3PreselectionComboBox()

        Dim list As IList(Of ECase3HIT1Preselection) = New List(Of ECase3HIT1Preselection)
        list.Add(ECase3HIT1Preselection.Undefined)
        list.Add(ECase3HIT1Preselection.Case4HIT1)

        ' The local list always holds two entries, so the combo is rebuilt only while it does not
        ' hold exactly two items.
        If list.Count <> Case3PreselectionComboBox.Items.Count Then
            Dim foundItemText As Boolean = False
            Dim foundItemIndex As Int32 = 0
            Dim defaultItemIndex As Int32 = 0

            Case3PreselectionComboBox.Items.Clear()

            For i As Int32 = 0 To list.Count - 1
                Dim item As New ValueListItem
                item.Text = My.Resources.InputResourcesAdvanced.GetString(DescriptionAttribute.GetDescription(list(i)))
                item.Value = list(i)

                Case3PreselectionComboBox.Items.Add(item)

                'Check if actual value found in the list of allowed values
                If locPosition.GeneralStatements.UsableElements.Case3HIT1Preselection = list(i) Then
                    foundItemText = True
                    foundItemIndex = i
                End If
            Next

            ' No default is ever recorded, so when the stored preselection is in neither entry,
            ' index 0 (Undefined) is selected.
            If foundItemText Then
                Case3PreselectionComboBox.SelectedIndex = foundItemIndex
            Else
                Case3PreselectionComboBox.SelectedIndex = defaultItemIndex
            End If

        End If
    End Sub

    ''' <summary>
    ''' Recomputes which input controls and panels are visible for the current geometry case and
    ''' design code, then moves the geometry, load and tab page panels into place. It can be called
    ''' repeatedly: panels already in place are reused, and panels that no longer apply are handed
    ''' back to their helper form.
    ''' </summary>
    Private Sub FillInputsPanels()
        Dim panel As Panel = Nothing

        ' The spring constant input is hidden for the three Case1 geometry cases.
        SpringConstantPanel.Visible = Not Me.IsGeometryCase("Case1_1", "Case1_2", "Case1_3")

        ElementsPanel.Visible = (Me.IsDesignCode("DIN 1045-1 HIT2", "SIA 262 HIT2", "CZ HIT2", "CZ EC2 HIT2", "BS HIT2", "PL HIT2", "A HIT2", "NL HIT2", "SWE HIT2", "SWE EC2 HIT2", "EC2 CZ HIT2", "ETA HIT2", "US HIT2", "BEL HIT2") AndAlso Not Me.IsGeometryCase("Case1_3"))
        ' The infill checkbox, its label and its line are shown only for design codes containing
        ' "HIT2" in Case2 to Case6. The edge infill checkbox and its picture are shown only in
        ' Case3 to Case5.
        chkbxArrangeInfills.Visible = locPosition.GeneralStatements.DesignCode.Contains("HIT2") AndAlso Me.IsGeometryCase("Case2", "Case3", "Case4", "Case5", "Case6")
        lbNonContinuousBearing.Visible = chkbxArrangeInfills.Visible
        Line3D5.Visible = chkbxArrangeInfills.Visible
        chkbxUseEdgeInfills.Visible = locPosition.GeneralStatements.DesignCode.Contains("HIT2") AndAlso Me.IsGeometryCase("Case3", "Case4", "Case5")
        pbCornerElements.Visible = chkbxUseEdgeInfills.Visible

        ' This reads ElementsPanel.Visible, so it must stay after the ElementsPanel assignment
        ' above; cut optimizing is shown exactly when the elements panel is not.
        CutOptimizingContainerPanel.Visible = Not ElementsPanel.Visible AndAlso Not Me.IsGeometryCase("Case1_3")

        TypeOfSlabContainerPanel.Visible = Not Me.IsGeometryCase("Case1_3")

        ConcreteContainerPanel.Visible = Not Me.IsGeometryCase("Case1_3")

        ' Count visible controls in container before Panel2BottomLineContainerPanel
        Dim visibleControlsCount As Int32 = -1
        For Each c As Control In Panel2.Controls
            If TypeOf c Is ComboBox AndAlso c.Visible Then
                visibleControlsCount += 1
            End If
        Next

        ' Sort controls with Top property
        Dim SortedListOfVisibleControlsExceptBottomContainer = (From cbx As Label In Panel2.Controls.OfType(Of Label)() Where cbx.Visible = True Order By cbx.Top Select cbx)

        ' Get last two controls and calculate position
        Dim lastTwoControls = SortedListOfVisibleControlsExceptBottomContainer.ToList()
        ' The visible labels sorted by Top are reversed, so item 0 is the lowest and item 1 the
        ' one above it. The checkbox goes below the lowest label by the gap between them. Example:
        ' labels at Top 100/Bottom 120 and Top 130/Bottom 150 give a gap of abs(120 - 130) = 10,
        ' so Top = 150 + 10 = 160.
        If lastTwoControls.Count >= 2 Then
            lastTwoControls.Reverse()
            cbx_statisfy1_3Vrd.Top = lastTwoControls.Item(0).Bottom + System.Math.Abs(lastTwoControls.Item(1).Bottom - lastTwoControls.Item(0).Top)

            'Just for optics are the refrence to another controls adjusted

            MaxUtilizationIndexLabel.Top = cbx_statisfy1_3Vrd.Top + 27
            ' The 27 and 3 pixel offsets keep the utilization label and its editor aligned with
            ' the checkbox that was just moved.
            MaxUtilizationIndexLabelNumEditNL.Top = MaxUtilizationIndexLabel.Top - 3
        End If

        Me.cbx_statisfy1_3Vrd.Visible = False

        ' Panel2 always ends 9 pixels below the bottom container panel, whatever is shown above
        ' it.
        Panel2.Height = Panel2BottomLineContainerPanel.Bottom + 9

        ' set enable property of elements 100 group depending design code and geometry case
        Me.Elements100cmCheckBox.Enabled = Not Me.IsGeometryCase("Case1_3")
        Me.Elements50cmCheckBox.Enabled = Elements100cmCheckBox.Enabled
        Me.Elements25cmCheckBox.Enabled = Elements100cmCheckBox.Enabled
        Me.ElementsInfillsCheckBox.Enabled = Elements100cmCheckBox.Enabled
        ' set visible property of elements 100 group depending design code and geometry case
        Me.Elements100cmCheckBox.Visible = Not Me.IsGeometryCase("Case1_3")
        Me.Elements50cmCheckBox.Visible = Elements100cmCheckBox.Visible
        Me.Elements25cmCheckBox.Visible = Elements100cmCheckBox.Visible
        Me.ElementsInfillsCheckBox.Visible = Elements100cmCheckBox.Visible
        ' The endless option is also hidden for Case1_1, while the custom fit option follows the
        ' group.
        Me.ElementsEndlessRadioButton.Visible = Not Me.IsGeometryCase("Case1_1", "Case1_3")
        Me.ElemensCustomFitRadioButton.Visible = Elements100cmCheckBox.Visible


        ' special checks if elemnets panel is visible
        CheckHIT2ElementCheckBoxes()


        ' geometry panels
        panel = wHhitInput.GetPanel(Of HIT.Project.hHitGeometry)(locPosition.Geometry.Components)
        ' Container pattern: if the container holds a panel other than the one GetPanel returned,
        ' that panel is handed back to its helper form by resetting its Parent. When the container
        ' is empty, the new panel is placed at 0,0 and the container takes on its height. A
        ' Nothing panel leaves the container empty.
        Me.hHitContainerPanel.AutoSize = True

        If hHitContainerPanel.Controls.Count = 1 AndAlso Not hHitContainerPanel.Controls.Item(0).Equals(panel) Then
            hHitContainerPanel.Controls.Item(0).Parent = Me.wHhitInput
        End If
        If Not panel Is Nothing And hHitContainerPanel.Controls.Count = 0 Then
            panel.Parent = Me.hHitContainerPanel
            panel.Location = New Point(0, 0)
            Me.hHitContainerPanel.Height = panel.Height
        End If

        ' When the container already holds the same panel, only its height is synced. A returned
        ' Nothing never equals the held panel, so that panel is handed back to wGeoSlab.
        panel = wGeoSlab.GetPanel(Of HIT.Project.CaseSlabGeomerie)(locPosition.Geometry.Components)
        If Me.GeoSlabContainerPanel.Controls.Count = 1 Then
            If Not Me.GeoSlabContainerPanel.Controls.Item(0).Equals(panel) Then
                Me.GeoSlabContainerPanel.Controls.Item(0).Parent = Me.wGeoSlab
            Else
                GeoSlabContainerPanel.Height = panel.Height
            End If
        End If
        If Not panel Is Nothing And GeoSlabContainerPanel.Controls.Count = 0 Then
            panel.Parent = Me.GeoSlabContainerPanel
            panel.Location = New Point(0, 0)
            Me.GeoSlabContainerPanel.Height = panel.Height
        End If

        ' Uses the same hand-back and attach steps for the nose geometry panel, with wNoseInput as
        ' the helper form.
        panel = wNoseInput.GetPanel(Of HIT.Project.NoseGeometry)(locPosition.Geometry.Components)
        If Me.NoseContainerPanel.Controls.Count = 1 Then
            If Not Me.NoseContainerPanel.Controls.Item(0).Equals(panel) Then
                Me.NoseContainerPanel.Controls.Item(0).Parent = Me.wNoseInput
            Else
                NoseContainerPanel.Height = panel.Height
            End If
        End If
        If Not panel Is Nothing And NoseContainerPanel.Controls.Count = 0 Then
            panel.Parent = Me.NoseContainerPanel
            panel.Location = New Point(0, 0)
            Me.NoseContainerPanel.Height = panel.Height
        End If

        ' bearing
        panel = wBearing.GetPanel(Of HitBearingBase)(locPosition.Bearing.Components)

        ' The bearing page is dropped for any Case1_ geometry unless
        ' ProgramProperties.HeightOffsetAllowed is set, and it is always dropped for Case1_3.
        If locPosition.Geometry.GeometryCase.Contains("Case1_") AndAlso Not ProgramProperties.HeightOffsetAllowed Then
            panel = Nothing
        End If

        If locPosition.Geometry.GeometryCase = "Case1_3" Then
            panel = Nothing
        End If

        ' When no bearing page applies and one is borrowed, it is removed from this form's
        ' TabControl1 and put back into wBearing's TabControl1. The field is then cleared so a
        ' later call can borrow the page again.
        If panel Is Nothing Then

            If Me.mBearingTabPage IsNot Nothing Then
                ' With searchAllChildren False, Find looks only at direct children of wBearing,
                ' and anything other than exactly one match throws InvalidOperationException.
                Dim c() As Control = wBearing.Controls.Find("TabControl1", False)
                If c.Length <> 1 Then
                    Throw New InvalidOperationException(My.Resources.Resources.SourceFormIsNotConstructedCorrectly)
                End If
                Dim bearingTab As TabControl = CType(c(0), TabControl)

                TabControl1.TabPages.Remove(Me.mBearingTabPage)
                If mBearingTabPage IsNot Nothing Then
                    bearingTab.TabPages.Add(Me.mBearingTabPage)
                End If
                Me.mBearingTabPage = Nothing
            End If
        Else
            If Me.mBearingTabPage Is Nothing Then

                Dim c() As Control = wBearing.Controls.Find("TabControl1", False)
                If c.Length <> 1 Then
                    Throw New InvalidOperationException(My.Resources.Resources.SourceFormIsNotConstructedCorrectly)
                End If

                ' BeginInvoke needs the form's handle to exist and runs the page move later from
                ' the message queue. Until the delegate runs, mBearingTabPage stays Nothing, and
                ' only the first page of the helper's tab control is moved.
                Me.BeginInvoke(
                 New Action(
                 Sub()
                     Dim bearingTab As TabControl = CType(c(0), TabControl)

                     If bearingTab.TabPages.Count > 0 Then
                         Me.mBearingTabPage = bearingTab.TabPages.Item(0)

                         bearingTab.TabPages.Remove(Me.mBearingTabPage)
                         Me.TabControl1.TabPages.Add(Me.mBearingTabPage)

                     End If

                 End Sub
                 ))

            End If
        End If

        ' Special Elemnts
        panel = Me.specialElements.GetPanel()
        ' The special elements page is dropped for every Case1_ geometry and for "US HIT2".
        If locPosition.Geometry.GeometryCase.Contains("Case1_") Or locPosition.GeneralStatements.DesignCode = "US HIT2" Then
            panel = Nothing
        End If

        ' Borrowing and returning work as for the bearing page: a borrowed page goes back to
        ' specialElements' TabControl1 and the field is cleared.
        If panel Is Nothing Then

            If Me.specialElementsTabPage IsNot Nothing Then
                Dim c() As Control = Me.specialElements.Controls.Find("TabControl1", False)
                If c.Length <> 1 Then
                    Throw New InvalidOperationException(My.Resources.Resources.SourceFormIsNotConstructedCorrectly)
                End If
                Dim elementsTab As TabControl = CType(c(0), TabControl)

                Me.TabControl1.TabPages.Remove(Me.specialElementsTabPage)
                If Me.specialElementsTabPage IsNot Nothing Then
                    elementsTab.TabPages.Add(Me.specialElementsTabPage)
                End If
                Me.specialElementsTabPage = Nothing
            End If
        Else
            If Me.specialElementsTabPage Is Nothing Then

                Dim c() As Control = specialElements.Controls.Find("TabControl1", False)
                If c.Length <> 1 Then
                    Throw New InvalidOperationException(My.Resources.Resources.SourceFormIsNotConstructedCorrectly)
                End If

                Me.BeginInvoke(
                 New Action(
                 Sub()
                     Dim elementTab As TabControl = CType(c(0), TabControl)

                     If elementTab.TabPages.Count > 0 Then
                         Me.specialElementsTabPage = elementTab.TabPages.Item(0)
                         elementTab.TabPages.Remove(Me.specialElementsTabPage)
                         TabControl1.TabPages.Add(Me.specialElementsTabPage)
                     End If

                 End Sub
                 ))

            End If
        End If

        ' Loads 
        panel = wLoads.GetPanel(Of ILoadData)(locPosition.Loads.Components)

        If Me.LoadsContainerPanel.Controls.Count = 1 Then
            If Not Me.LoadsContainerPanel.Controls.Item(0).Equals(panel) Then
                Me.LoadsContainerPanel.Controls.Item(0).Parent = Me.wLoads
            Else
                LoadsContainerPanel.Height = panel.Height
            End If
        End If
        If Not panel Is Nothing And LoadsContainerPanel.Controls.Count = 0 Then
            panel.Parent = Me.LoadsContainerPanel
            panel.Location = New Point(0, 0)
            Me.LoadsContainerPanel.Height = panel.Height
        End If

        ' PSF
        panel = wPSF.GetPanel(Of PartialSafetyFactor)(locPosition.Loads.Components)
        ' The safety factor page uses the same borrow and return steps as the bearing page, but
        ' the move happens at once rather than through BeginInvoke.
        If panel Is Nothing Then

            If Me.mPSFTabPage IsNot Nothing Then
                Dim c() As Control = wPSF.Controls.Find("TabControl1", False)
                If c.Length <> 1 Then
                    Throw New InvalidOperationException(My.Resources.Resources.SourceFormIsNotConstructedCorrectly)
                End If
                Dim PSFTabControl As TabControl = CType(c(0), TabControl)

                Me.TabControl1.TabPages.Remove(Me.mPSFTabPage)
                If mPSFTabPage IsNot Nothing Then
                    PSFTabControl.TabPages.Add(Me.mPSFTabPage)
                End If
                Me.mPSFTabPage = Nothing
            End If
        Else
            If Me.mPSFTabPage Is Nothing Then
                ' Remove the inner tab from the designer
                Dim c() As Control = wPSF.Controls.Find("TabControl1", False)
                If c.Length <> 1 Then
                    Throw New InvalidOperationException(My.Resources.Resources.SourceFormIsNotConstructedCorrectly)
                End If
                Dim PSFTabControl As TabControl = CType(c(0), TabControl)
                If PSFTabControl.TabPages.Count > 0 Then
                    mPSFTabPage = PSFTabControl.TabPages.Item(0)
                    PSFTabControl.TabPages.Remove(mPSFTabPage)
                    Me.TabControl1.TabPages.Add(mPSFTabPage)
                End If
            End If
        End If
        End Sub


    ''' <summary>
    ''' Set a Value from TabConent to ComboBoxes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDefaultValues()
        'Check if default loading is the same as in the Struct. Model

        If CType(CType(FireProtectionComboBox.SelectedItem, ValueListItem).Value, FireProtectionType) <> locPosition.GeneralStatements.FireProtection Then
            ' Runs only when the selected item's value differs from the stored FireProtection.
            ' SelectedItem must be a ValueListItem here, because a Nothing selection fails when
            ' .Value is read. foundItem starts True and becomes False on a match, so True after
            ' the loop means the stored value has no item, and an exception naming that value is
            ' thrown.
            Dim foundItem As Boolean = True

            'Search selected loading in the list of loadings that are possible for selection in the combo box
            For i As Int32 = 0 To FireProtectionComboBox.Items.Count - 1
                If CType(CType(FireProtectionComboBox.Items(i), ValueListItem).Value, FireProtectionType) = locPosition.GeneralStatements.FireProtection Then
                    'select loading in the combo box
                    FireProtectionComboBox.SelectedIndex = i
                    foundItem = False
                    Exit For
                End If
            Next

            If foundItem Then
                Throw New Exception(String.Format("""FireProtectionType.{0}"" {1}", locPosition.GeneralStatements.FireProtection.ToString(), " is not in list!"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the button tagged "continue" among the children of the first control on the given tab
    ''' page. Every Button checked before the match needs a non-null Tag, and a page without such a
    ''' button makes the Width check below throw.
    ''' </summary>
    Private Sub SetCoutinueButton(ByVal tabPageIndex As Integer)
        Dim continueButton As Button = Nothing

        For Each ctrl As Control In TabControl1.TabPages(tabPageIndex).Controls(0).Controls
            If TypeOf ctrl Is Button AndAlso ctrl.Tag.ToString().Equals("continue") Then
                continueButton = CType(ctrl, Button)
                Exit For
            End If
        Next

        ' On the last tab the button becomes the new calculation button, stored in
        ' _TabCalculationButton, and is enabled unless the validating controller reports
        ' Status.Error. Shifting Left by 38 while changing the width by 38 keeps the right edge
        ' fixed. Example: Left 500 and Width 86 end at 586, and Left 462 and Width 124 also end at
        ' 586.
        If tabPageIndex = TabControl1.TabCount - 1 Then
            If continueButton.Width <> 124 Then
                continueButton.Left -= 38
                continueButton.Width = 124
                continueButton.Text = My.Resources.InputResources.NewCalculation
            End If
            _TabCalculationButton = continueButton
            _TabCalculationButton.Enabled = Not (_ValidatingController.Status = Status.Error)
            Return
        End If

        ' The width check keeps the resize idempotent: a button already 86 wide is not shifted
        ' again. Buttons on tabs other than the last are always enabled.
        If continueButton.Width <> 86 Then
            continueButton.Left += 38
            continueButton.Width = 86
            continueButton.Text = My.Resources.InputResources.ContinueText
        End If
        continueButton.Enabled = True
    End Sub
#End Region
End Class
