' Edits the slab geometry of a HIT position in a form whose SlabGeoPanel is laid out for each
' geometry case. GetPanel picks the first list entry of the requested type, and SetView stacks
' only the panels that case uses. ModelPropertyChanged is driven by the view controller and pushes
' model values into the controls through RefreshAllValues or RefreshValues. Control events write
' edited values back to the geometry object held in m_GeoData. The cover combos hold one entry per
' cover of the current design code, so a selected index maps straight to a cover. The first full
' refresh also sets up unit labels, and closing the form detaches from the controller and the
' language service.
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services

Public Class frmGeoSlabInput : Inherits frmViewBase : Implements IView : Implements IAllControlsValidating

#Region "Fields"

    ''' <summary>
    ''' Geometry object currently shown; it is set only by RefreshAllValues and read by every
    ''' write-back handler. TypeOf on Nothing is False, so the Validated handlers do nothing until
    ''' it is set.
    ''' </summary>
    Private m_GeoData As IGeoData
    ''' <summary>
    ''' Design code last read by a fill method; the combo handlers index its ConcreteCovers list, so
    ''' it must be the list the combos were filled from.
    ''' </summary>
    Private m_DesignCode As DesignCode
    ''' <summary>
    ''' True until the first full refresh, which then takes the cover default from the design code
    ''' and sets up the unit labels.
    ''' </summary>
    Private m_IsInit As Boolean = True

    Private m_ValidatingValues As SellaVia.Validating.IValidatingValues
    ''' <summary>
    ''' Kept so FormClosing can remove the same CultureChanged handler it added.
    ''' </summary>
    Private m_LanguageService As ILanguageService

#End Region

#Region "Constructors"

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Registiert in View-Controller.
        ViewController.Attach(Me)

        ' Validating values are taken only when the controller service is registered; otherwise
        ' the field stays Nothing.
        Dim validatingController As IValidatingController = CType(ApplicationServices.GetInstance.GetService(GetType(IValidatingController)), IValidatingController)
        If (validatingController IsNot Nothing) Then
            Me.m_ValidatingValues = validatingController.ValidatingValues
        End If

        ' In MBControl mode the count, width, length and Lk edits and the nomC combo cannot be
        ' edited, though values still flow in from the model.
        CountNumEdit.Enabled = Not IsMBControled
        B12NumEdit.Enabled = Not IsMBControled
        BNumEdit.Enabled = Not IsMBControled
        LNumEdit.Enabled = Not IsMBControled
        LkNumEdit.Enabled = Not IsMBControled
        LkxNumEdit.Enabled = Not IsMBControled
        LkyNumEdit.Enabled = Not IsMBControled
        nomCComboBox.Enabled = Not IsMBControled

        ' Cover labels start with the main linear unit; RefreshMearsureUnits later adds the cm
        ' hint when the main unit is not cm.
        NomCLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
        NomCyLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)

        ' Slab dimension labels use the slab linear unit, which can differ from the main unit used
        ' for covers.
        B12Label.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        BLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        txLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        tyLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        LLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        LkLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        LkxLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        LkyLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)
        LstLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.SlabLinearUnit.Symbol)

        m_IsInit = True

        ' Culture changes re-apply resources and reload values; FormClosing removes this handler
        ' again.
        m_LanguageService = CType(ApplicationServices.GetInstance.GetService(GetType(ILanguageService)), ILanguageService)
        If m_LanguageService IsNot Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' True when the program runs in MBControl mode. The constructor reads it only once, so a later
    ''' mode change does not re-enable the edits.
    ''' </summary>
    Protected ReadOnly Property IsMBControled() As Boolean
        Get
            Return ProgramProperties.ProgramMode = HIT.Contract.EProgramMode.MBControl
        End Get
    End Property

#End Region


#Region "Public Methods"

    ''' <summary>
    ''' Finds the first list entry of type T, lays out SlabGeoPanel for it and returns that panel;
    ''' returns Nothing for a null list or when nothing matches. The match is cast to
    ''' CaseSlabGeomerie, so T must be that type or derive from it, or the cast throws. The entry is
    ''' not stored; m_GeoData is set later by the model refresh.
    ''' </summary>
    Public Function GetPanel(Of T)(ByVal CompList As List(Of IGeoData)) As System.Windows.Forms.Panel
        If CompList Is Nothing Then
            Return Nothing
        Else
            For i As Integer = 0 To CompList.Count - 1
                If TypeOf CompList(i) Is T Then
                    SetView(CType(CompList(i), Project.CaseSlabGeomerie))
                    Return SlabGeoPanel
                End If
            Next
            Return Nothing
        End If
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Places the child panels of SlabGeoPanel for one geometry case, stacking the used ones from y
    ''' = 0 downward while top holds the running bottom edge, and hides the rest. Every branch sets
    ''' the visibility of each panel because the same panels are reused across calls.
    ''' </summary>
    Private Sub SetView(ByVal slabGeomerie As Project.CaseSlabGeomerie)
        Dim top As Integer = 0

        SlabGeoPanel.SuspendLayout()
        ' Matching is by simple type name, so a derived type with its own name matches no branch,
        ' moves no panel and leaves top at 0.
        If slabGeomerie.GetType.Name = GetType(Case1Dot1SlabGeometrie).Name Then
            CountPanel.Visible = True
            top = CountPanel.Height
            B12Panel.Visible = False
            BPanel.Visible = False
            LPanel.Visible = False
            LKPanel.Visible = False
            LkxPanel.Visible = False
            LkyPanel.Visible = False
            LstPanel.Visible = False

            ' NomcPanel sits right under the count panel, and top becomes its bottom edge.
            NomcPanel.Location = New Point(0, top)
            top = top + NomcPanel.Height
            NomcPanel.Visible = True

            NomCyPanel.Visible = False
        End If
        ' Case1Dot2 starts with the B12 width panel at the top in place of the count.
        If slabGeomerie.GetType.Name = GetType(Case1Dot2SlabGeometrie).Name Then
            CountPanel.Visible = False

            B12Panel.Location = New Point(0, 0)
            top = B12Panel.Height
            B12Panel.Visible = True

            BPanel.Visible = False
            LPanel.Visible = False
            LKPanel.Visible = False
            LkxPanel.Visible = False
            LkyPanel.Visible = False
            LstPanel.Visible = False

            NomcPanel.Location = New Point(0, top)
            top = top + NomcPanel.Height
            NomcPanel.Visible = True

            NomCyPanel.Visible = False
        End If
        ' Case1Dot3 shows only the count panel, so no cover can be chosen for this case.
        If slabGeomerie.GetType.Name = GetType(Case1Dot3SlabGeometrie).Name Then
            CountPanel.Visible = True
            top = CountPanel.Height
            B12Panel.Visible = False
            BPanel.Visible = False
            LPanel.Visible = False
            LKPanel.Visible = False
            LkxPanel.Visible = False
            LkyPanel.Visible = False
            LstPanel.Visible = False
            NomcPanel.Visible = False

            NomCyPanel.Visible = False
        End If
        If slabGeomerie.GetType.Name = GetType(Case2SlabGeometrie).Name Then
            CountPanel.Visible = False
            B12Panel.Visible = False

            ' BPanel is collapsed and made non-expandable here; only Case4 and Case5 open it.
            BPanel.Expanded = False
            BPanel.Expandable = False

            BPanel.Location = New Point(0, 0)
            top = BPanel.Height
            BPanel.Visible = True

            LPanel.Location = New Point(0, top)
            top = top + LPanel.Height
            LPanel.Visible = True

            LKPanel.Visible = False
            LkxPanel.Visible = False
            LkyPanel.Visible = False
            LstPanel.Visible = False

            NomcPanel.Location = New Point(0, top)
            top = top + NomcPanel.Height
            NomcPanel.Visible = True

            NomCyPanel.Visible = False
        End If
        If slabGeomerie.GetType.Name = GetType(Case3SlabGeometrie).Name Then
            CountPanel.Visible = False
            B12Panel.Visible = False

            BPanel.Expanded = False
            BPanel.Expandable = False

            BPanel.Location = New Point(0, 0)
            top = BPanel.Height
            BPanel.Visible = True

            LPanel.Location = New Point(0, top)
            top = top + LPanel.Height
            LPanel.Visible = True

            ' Case3 adds the Lk panel between L and the cover, and it is the first case to show
            ' the y cover panel below the x cover.
            LKPanel.Location = New Point(0, top)
            top = top + LKPanel.Height
            LKPanel.Visible = True

            LkxPanel.Visible = False
            LkyPanel.Visible = False
            LstPanel.Visible = False

            NomcPanel.Location = New Point(0, top)
            top = top + NomcPanel.Height
            NomcPanel.Visible = True

            NomCyPanel.Location = New Point(0, top)
            top = top + NomCyPanel.Height
            NomCyPanel.Visible = True
        End If
        If slabGeomerie.GetType.Name = GetType(Case4SlabGeometrie).Name Then
            CountPanel.Visible = False
            B12Panel.Visible = False

            ' Case4 and Case5 are the only cases with BPanel expanded and expandable.
            BPanel.Expanded = True
            BPanel.Expandable = True

            BPanel.Location = New Point(0, 0)
            top = BPanel.Height
            BPanel.Visible = True
            LPanel.Location = New Point(0, top)
            top = top + LPanel.Height
            LPanel.Visible = True
            LKPanel.Visible = False
            LkxPanel.Visible = False
            LkyPanel.Visible = False
            LstPanel.Visible = False

            NomcPanel.Location = New Point(0, top)
            top = top + NomcPanel.Height
            NomcPanel.Visible = True

            NomCyPanel.Location = New Point(0, top)
            top = top + NomCyPanel.Height
            NomCyPanel.Visible = True
        End If
        If slabGeomerie.GetType.Name = GetType(Case5SlabGeometrie).Name Then
            CountPanel.Visible = False
            B12Panel.Visible = False

            BPanel.Expanded = True
            BPanel.Expandable = True

            BPanel.Location = New Point(0, 0)
            top = BPanel.Height
            BPanel.Visible = True
            LPanel.Location = New Point(0, top)
            top = top + LPanel.Height
            LPanel.Visible = True
            LKPanel.Visible = False

            ' Case5 uses the Lkx and Lky pair where Case3 had the single Lk panel.
            LkxPanel.Location = New Point(0, top)
            top = top + LkxPanel.Height
            LkxPanel.Visible = True

            LkyPanel.Location = New Point(0, top)
            top = top + LkyPanel.Height
            LkyPanel.Visible = True

            LstPanel.Visible = False

            NomcPanel.Location = New Point(0, top)
            top = top + NomcPanel.Height
            NomcPanel.Visible = True


            NomCyPanel.Location = New Point(0, top)
            top = top + NomCyPanel.Height
            NomCyPanel.Visible = True
        End If
        If slabGeomerie.GetType.Name = GetType(Case6SlabGeometrie).Name Then
            CountPanel.Visible = False
            B12Panel.Visible = False

            BPanel.Expanded = False
            BPanel.Expandable = False

            BPanel.Location = New Point(0, 0)
            top = BPanel.Height
            BPanel.Visible = True
            LPanel.Location = New Point(0, top)
            top = top + LPanel.Height
            LPanel.Visible = True
            LKPanel.Visible = False
            LkxPanel.Visible = False
            LkyPanel.Visible = False

            ' Case6 inserts LstPanel between L and the cover and hides the y cover.
            LstPanel.Location = New Point(0, top)
            top = top + LstPanel.Height
            LstPanel.Visible = True

            NomcPanel.Location = New Point(0, top)
            top = top + NomcPanel.Height
            NomcPanel.Visible = True

            NomCyPanel.Visible = False
        End If

        ' The divider goes 5 px below the last visible panel, and the host panel ends 5 px below
        ' the divider. Example: Case2 with B, L and nomC panels 30 px high each gives top 90, the
        ' divider at 95 and, with a 2 px divider, a panel height of 102.
        Line3D1.Location = New Point(Line3D1.Location.X, top + 5)
        SlabGeoPanel.Height = Line3D1.Top + Line3D1.Height + 5

        ' ResumeLayout(False) skips an immediate layout pass; the positions were already set
        ' explicitly above.
        SlabGeoPanel.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Refills both cover combos in the current main unit while keeping the stored covers, updates
    ''' the cover labels, then converts the slab dimension edits if the slab unit changed. Both
    ''' fills read m_GeoData, so this must run after RefreshAllValues has set it.
    ''' </summary>
    Protected Overrides Sub RefreshMearsureUnits()
        FillConcreteCoverComboBox(False)
        FillConcreteCoverYComboBox(False)
        ' With a cm main unit the labels read like [cm]; otherwise the main symbol is followed by
        ' cm in parentheses, matching combo entries that append the cm value.
        If locAppMeasureUnit.MainLinearUnit.Symbol = SellaVia.Measurement.Linear.cm.Symbol Then
            NomCLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
            NomCyLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
        Else
            NomCLabel.TextMeasure = String.Format("[{0} ({1})]", locAppMeasureUnit.MainLinearUnit.Symbol, SellaVia.Measurement.Linear.cm.Symbol)
            NomCyLabel.TextMeasure = String.Format("[{0} ({1})]", locAppMeasureUnit.MainLinearUnit.Symbol, SellaVia.Measurement.Linear.cm.Symbol)
        End If

        ' Conversion runs only when the slab unit symbol differs from CurrentSlabLinearUnit. Each
        ' label and edit pair is passed with the old unit, the new unit and its variable id, and
        ' B12 shares the B id.
        If CurrentSlabLinearUnit.Symbol <> locAppMeasureUnit.SlabLinearUnit.Symbol Then
            ControlRefreshLinealUnit(B12Label, B12NumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.B)
            ControlRefreshLinealUnit(BLabel, BNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.B)
            ControlRefreshLinealUnit(txLabel, txNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.tx)
            ControlRefreshLinealUnit(LLabel, LNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.L)
            ControlRefreshLinealUnit(tyLabel, tyNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.ty)
            ControlRefreshLinealUnit(LkLabel, LkNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.Lk)
            ControlRefreshLinealUnit(LkxLabel, LkxNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.Lkx)
            ControlRefreshLinealUnit(LkyLabel, LkyNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.Lky)
            ControlRefreshLinealUnit(LstLabel, LstNumEdit, CurrentSlabLinearUnit, locAppMeasureUnit.SlabLinearUnit, EVarNameID.LSt)
        End If
    End Sub

    ''' <summary>
    ''' Loads every control from one geometry object: covers and labels first, then the fields of
    ''' its exact case. A Nothing argument leaves the form and m_GeoData untouched.
    ''' </summary>
    Private Sub RefreshAllValues(ByVal data As IGeoData, ByVal setConcreteCoverDefault As Boolean)
        If data IsNot Nothing Then
            ' Stored first because both fill methods and RefreshTVName read m_GeoData.
            m_GeoData = data
            FillConcreteCoverComboBox(setConcreteCoverDefault)
            FillConcreteCoverYComboBox(setConcreteCoverDefault)
            RefreshTVName()
            If TypeOf data Is CaseSlabGeomerie Then
                Dim slgData As CaseSlabGeomerie = CType(data, CaseSlabGeomerie)
                ' When the y cover panel is shown, the x cover uses the nomCx format id. Visible
                ' reads False while any parent is hidden, so this depends on SetView having run
                ' and the form being shown.
                If NomCyPanel.Visible = True Then
                    nomCComboBox.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.nomC(locAppMeasureUnit.MainLinearUnit), EVarNameID.nomCx)
                Else
                    nomCComboBox.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.nomC(locAppMeasureUnit.MainLinearUnit), EVarNameID.nomC)
                End If
                ' nomCy text is written for every slab case, even when its panel is hidden.
                nomCyComboBox.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.nomCy(locAppMeasureUnit.MainLinearUnit), EVarNameID.nomCy)
            End If
            ' Exact type checks select the case-specific fields, but the Case2 branch uses TypeOf,
            ' which also matches types derived from Case2SlabGeometrie.
            If data.GetType Is GetType(Case1Dot1SlabGeometrie) Then
                Dim slgData As Case1Dot1SlabGeometrie = CType(data, Case1Dot1SlabGeometrie)
                CountNumEdit.Value = slgData.Count
            ElseIf data.GetType Is GetType(Case1Dot2SlabGeometrie) Then
                Dim slgData As Case1Dot2SlabGeometrie = CType(data, Case1Dot2SlabGeometrie)
                B12NumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.B(locAppMeasureUnit.SlabLinearUnit), EVarNameID.B)
            ElseIf data.GetType Is GetType(Case1Dot3SlabGeometrie) Then
                Dim slgData As Case1Dot3SlabGeometrie = CType(data, Case1Dot3SlabGeometrie)
                CountNumEdit.Value = slgData.Count
            ElseIf TypeOf data Is Case2SlabGeometrie Then
                Dim slgData As Case2SlabGeometrie = CType(data, Case2SlabGeometrie)
                BNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.B(locAppMeasureUnit.SlabLinearUnit), EVarNameID.B)
                LNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.L(locAppMeasureUnit.SlabLinearUnit), EVarNameID.L)
                txNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.tx(locAppMeasureUnit.SlabLinearUnit), EVarNameID.tx)
                tyNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.ty(locAppMeasureUnit.SlabLinearUnit), EVarNameID.ty)
            End If
            ' This second chain adds the extra lengths: Lk for Case3, Lkx and Lky for Case5 and
            ' LSt for Case6. Case4 adds nothing beyond the shared fields.
            If data.GetType Is GetType(Case3SlabGeometrie) Then
                Dim slgData As Case3SlabGeometrie = CType(data, Case3SlabGeometrie)
                LkNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.Lk(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Lk)
            ElseIf data.GetType IsNot GetType(Case4SlabGeometrie) Then
                If data.GetType Is GetType(Case5SlabGeometrie) Then
                    Dim slgData As Case5SlabGeometrie = CType(data, Case5SlabGeometrie)
                    LkxNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.Lkx(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Lkx)
                    LkyNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.Lky(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Lky)
                ElseIf data.GetType Is GetType(Case6SlabGeometrie) Then
                    Dim slgData As Case6SlabGeometrie = CType(data, Case6SlabGeometrie)
                    LstNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.LSt(locAppMeasureUnit.SlabLinearUnit), EVarNameID.LSt)
                End If
            End If
        End If
    End Sub


#Region "Calculation"

    Private Sub FillConcreteCoverComboBox(ByVal setConcreteCoverDefault As Boolean)
        ' The preselection is the stored nomC in mm. Matching uses mm with a 0.001 tolerance, and
        ' when no cover matches, index 0 stays selected.
        Dim selectValue As Double = CType(m_GeoData, CaseSlabGeomerie).nomC(SellaVia.Measurement.Linear.mm)
        Dim selIndex As Integer = 0

        nomCComboBox.Items.Clear()

        ' The design code is fetched on every fill so a changed code takes effect, and
        ' m_DesignCode is replaced here.
        Dim designCodeService As SellaVia.Common.IDesignCodeService = CType(ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IDesignCodeService)), SellaVia.Common.IDesignCodeService)
        m_DesignCode = CType(designCodeService.Code, DesignCode)
        If setConcreteCoverDefault Then
            selectValue = m_DesignCode.ConcreteCoverDefault.Value(SellaVia.Measurement.Linear.mm)
        End If

        If locAppMeasureUnit.MainLinearUnit.Symbol = SellaVia.Measurement.Linear.cm.Symbol Then

            ' Entries are added in ConcreteCovers order, which keeps combo index equal to cover
            ' index for the selection handler. When several covers match, the last match wins.
            For i As Integer = 0 To m_DesignCode.ConcreteCovers.Count - 1
                nomCComboBox.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(m_DesignCode.ConcreteCovers(i).Value(locAppMeasureUnit.MainLinearUnit), EVarNameID.nomC))
                If Math.Abs(m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.mm) - selectValue) < 0.001 Then
                    selIndex = i
                End If
            Next

        Else
            ' For other units each entry shows the converted value followed by the cm value in
            ' parentheses.
            Dim coverTexts As New List(Of Tuple(Of String, String))
            For i As Integer = 0 To m_DesignCode.ConcreteCovers.Count - 1
                Dim value1 As String = locAppMeasureUnit.ValueToStringWithFormat(MeasurementBase(Of SellaVia.Measurement.Linear, MeasurementUnit(Of SellaVia.Measurement.Linear)).Convert(m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.cm), SellaVia.Measurement.Linear.cm, locAppMeasureUnit.MainLinearUnit), EVarNameID.nomC)
                Dim value2 As Double = m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.cm)
                Dim value2S As String = value2.ToString
                coverTexts.Add(New Tuple(Of String, String)(value1, value2S))
                If Math.Abs(m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.mm) - selectValue) < 0.001 Then
                    selIndex = i
                End If
            Next

            ' Max expects at least one cover. Each text is left-padded by two spaces per character
            ' it is shorter than the longest, then gets two spaces on the right. Example: texts
            ' 1.5 and 12.5 give maxLengh 4. For 1.5, padLeft is 5 and padright is 7, so it gets
            ' two leading and two trailing spaces; 12.5 gets 4 and 6.
            Dim maxLengh As Integer = coverTexts.Max(Function(t) t.Item1.Length)
            For Each t In coverTexts
                Dim padLeft As Integer = t.Item1.Length + (maxLengh - t.Item1.Length) * 2
                Dim padright As Integer = padLeft + 2
                nomCComboBox.Items.Add(String.Format("{0} ({1})", t.Item1.PadLeft(padLeft).PadRight(padright), t.Item2))
            Next
        End If

        ' Setting SelectedIndex after the Clear raises SelectedIndexChanged, which writes the
        ' chosen cover back to the geometry unless DoNotRefresh is set. With the default flag,
        ' this is how a new design code replaces nomC.
        If m_DesignCode.ConcreteCovers.Count > 0 Then
            nomCComboBox.SelectedIndex = selIndex
        End If

    End Sub

    ''' <summary>
    ''' Same procedure as FillConcreteCoverComboBox, but for nomCy and nomCyComboBox. Entries still
    ''' use the nomC format id, and the preselection starts from the stored nomCy.
    ''' </summary>
    Private Sub FillConcreteCoverYComboBox(ByVal setConcreteCoverDefault As Boolean)
        Dim selectValue As Double = CType(m_GeoData, CaseSlabGeomerie).nomCy(SellaVia.Measurement.Linear.mm)
        Dim selIndex As Integer = 0

        nomCyComboBox.Items.Clear()

        Dim designCodeService As SellaVia.Common.IDesignCodeService = CType(ApplicationServices.GetInstance.GetService(GetType(SellaVia.Common.IDesignCodeService)), SellaVia.Common.IDesignCodeService)

        ' This overwrites m_DesignCode again, so both combos index the same code's covers.
        m_DesignCode = CType(designCodeService.Code, DesignCode)

        If setConcreteCoverDefault Then
            selectValue = m_DesignCode.ConcreteCoverDefault.Value(SellaVia.Measurement.Linear.mm)
        End If

        If locAppMeasureUnit.MainLinearUnit.Symbol = SellaVia.Measurement.Linear.cm.Symbol Then

            For i As Integer = 0 To m_DesignCode.ConcreteCovers.Count - 1
                nomCyComboBox.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(m_DesignCode.ConcreteCovers(i).Value(locAppMeasureUnit.MainLinearUnit), EVarNameID.nomC))
                If Math.Abs(m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.mm) - selectValue) < 0.001 Then
                    selIndex = i
                End If
            Next

        Else
            Dim coverTexts As New List(Of Tuple(Of String, String))
            For i As Integer = 0 To m_DesignCode.ConcreteCovers.Count - 1
                Dim value1 As String = locAppMeasureUnit.ValueToStringWithFormat(MeasurementBase(Of SellaVia.Measurement.Linear, MeasurementUnit(Of SellaVia.Measurement.Linear)).Convert(m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.cm), SellaVia.Measurement.Linear.cm, locAppMeasureUnit.MainLinearUnit), EVarNameID.nomC)
                Dim value2 As Double = m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.cm)
                Dim value2S As String = value2.ToString
                coverTexts.Add(New Tuple(Of String, String)(value1, value2S))
                If Math.Abs(m_DesignCode.ConcreteCovers(i).Value(SellaVia.Measurement.Linear.mm) - selectValue) < 0.001 Then
                    selIndex = i
                End If
            Next

            ' Same padding rule as the x cover combo, so both lists line up alike.
            Dim maxLengh As Integer = coverTexts.Max(Function(t) t.Item1.Length)
            For Each t In coverTexts
                Dim padLeft As Integer = t.Item1.Length + (maxLengh - t.Item1.Length) * 2
                Dim padright As Integer = padLeft + 2
                nomCyComboBox.Items.Add(String.Format("{0} ({1})", t.Item1.PadLeft(padLeft).PadRight(padright), t.Item2))
            Next
        End If

        If m_DesignCode.ConcreteCovers.Count > 0 Then
            nomCyComboBox.SelectedIndex = selIndex
        End If

    End Sub

    ''' <summary>
    ''' Entry point for model notices from the view controller. Structural changes rebuild every
    ''' control, while other property names update a single edit.
    ''' </summary>
    Public Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        Try
            Select Case e.PropertyName
                ' A model replacement, a geometry case change or a design code change triggers a
                ' full refresh.
                Case "IModel", "Geomentry.GeometryCase", "GeneralStatements.DesignCode"
                    Dim model As HitPosition = CType(ViewController.Model, HitPosition)
                    ' For a design code containing " HIT2" with geometry Case2, ty is locked and
                    ' set to 8 cm in the model before the values are read, so the disabled edit
                    ' shows the forced value.
                    If model.GeneralStatements.DesignCode.Contains(" HIT2") AndAlso String.Equals(model.Geometry.GeometryCase, "Case2") Then
                        tyNumEdit.Enabled = False
                        model.Geometry.GetComponentObject(Of Case2SlabGeometrie).ty(SellaVia.Measurement.Linear.cm) = 8.0
                    Else
                        tyNumEdit.Enabled = True
                    End If

                    ' Cover defaults come from the design code when the code changed or on the
                    ' first refresh; otherwise the stored covers are kept.
                    RefreshAllValues(model.Geometry.GetComponent(Of CaseSlabGeomerie), e.PropertyName = "GeneralStatements.DesignCode" Or m_IsInit)
                    ' Unit labels are set up once, after m_GeoData exists for the combo fills.
                    If m_IsInit Then
                        RefreshMearsureUnits()
                    End If
                    m_IsInit = False
                Case Else
                    RefreshValues(e)
            End Select

        Catch ex As Exception
            ' Errors are logged together with the model XML and are not rethrown to the
            ' controller.
            Dim dService As SellaVia.Services.IDataElementService = HIT.Services.ApplicationServices.getSingletonService(Of SellaVia.Services.IDataElementService)()
            Dim viewControllerService As IViewController = CType(ApplicationServices.GetInstance.GetService(GetType(IViewController)), IViewController)
            SellaVia.Log.LogWriter.Write(SellaVia.Log.ELogType.Error, ex, dService.Root.GetDataXML(CType(viewControllerService.Model, HitPosition)))
        End Try

    End Sub

    ''' <summary>
    ''' Uses only the last dot-separated segment of the property name, so Geometry.Lk gives Lk. It
    ''' rewrites just that edit when m_GeoData is of the matching case, and other names are ignored.
    ''' </summary>
    Private Sub RefreshValues(ByVal e As System.ComponentModel.PropertyChangedEventArgs)

        Dim sp As String() = e.PropertyName.Split("."c)

        If sp.Length > 0 Then
            Select Case sp(sp.Length - 1)
                Case "L"
                    ' L and B use TypeOf, so derived types match too; Lk, Lkx, Lky and LSt need
                    ' the exact type.
                    If TypeOf m_GeoData Is Case2SlabGeometrie Then
                        Dim slgData As Case2SlabGeometrie = CType(m_GeoData, Case2SlabGeometrie)
                        LNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.L(locAppMeasureUnit.SlabLinearUnit), EVarNameID.L)
                    End If
                Case "B"
                    If TypeOf m_GeoData Is Case2SlabGeometrie Then
                        Dim slgData As Case2SlabGeometrie = CType(m_GeoData, Case2SlabGeometrie)
                        BNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.B(locAppMeasureUnit.SlabLinearUnit), EVarNameID.B)
                    End If
                Case "Lk"
                    If m_GeoData.GetType Is GetType(Case3SlabGeometrie) Then
                        Dim slgData As Case3SlabGeometrie = CType(m_GeoData, Case3SlabGeometrie)
                        LkNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.Lk(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Lk)
                    End If
                Case "Lkx"
                    If m_GeoData.GetType Is GetType(Case5SlabGeometrie) Then
                        Dim slgData As Case5SlabGeometrie = CType(m_GeoData, Case5SlabGeometrie)
                        LkxNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.Lkx(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Lkx)
                    End If
                Case "Lky"
                    If m_GeoData.GetType Is GetType(Case5SlabGeometrie) Then
                        Dim slgData As Case5SlabGeometrie = CType(m_GeoData, Case5SlabGeometrie)
                        LkyNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.Lky(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Lky)
                    End If
                Case "LSt"
                    If m_GeoData.GetType Is GetType(Case6SlabGeometrie) Then
                        Dim slgData As Case6SlabGeometrie = CType(m_GeoData, Case6SlabGeometrie)
                        LstNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(slgData.LSt(locAppMeasureUnit.SlabLinearUnit), EVarNameID.LSt)
                    End If
            End Select
        End If

    End Sub

#End Region

#Region "PropertyChanged of view"


    ''' <summary>
    ''' Maps the selected index straight into m_DesignCode.ConcreteCovers, so that list must be the
    ''' one this combo was filled from. The value is stored in mm, and DoNotRefresh suppresses the
    ''' write.
    ''' </summary>
    Private Sub nomCComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nomCComboBox.SelectedIndexChanged
        Dim slabGeo As CaseSlabGeomerie = CType(m_GeoData, CaseSlabGeomerie)
        If Me.DoNotRefresh Then
            Return
        End If
        slabGeo.nomC(SellaVia.Measurement.Linear.mm) = m_DesignCode.ConcreteCovers(nomCComboBox.SelectedIndex).Value(SellaVia.Measurement.Linear.mm)
    End Sub

    ''' <summary>
    ''' Same mapping as the x cover handler, writing nomCy in mm.
    ''' </summary>
    Private Sub nomCyComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles nomCyComboBox.SelectedIndexChanged
        Dim slabGeo As CaseSlabGeomerie = CType(m_GeoData, CaseSlabGeomerie)
        If Me.DoNotRefresh Then
            Return
        End If
        slabGeo.nomCy(SellaVia.Measurement.Linear.mm) = m_DesignCode.ConcreteCovers(nomCyComboBox.SelectedIndex).Value(SellaVia.Measurement.Linear.mm)
    End Sub

    ''' <summary>
    ''' Count is written only for Case1Dot1 and Case1Dot3. CInt rounds a fractional value to the
    ''' nearest integer, and halves round to even.
    ''' </summary>
    Private Sub CountNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountNumEdit.Validated
        If TypeOf m_GeoData Is Case1Dot1SlabGeometrie Then
            Dim slgData As Case1Dot1SlabGeometrie = CType(m_GeoData, Case1Dot1SlabGeometrie)
            slgData.Count = CInt(CountNumEdit.Value)
        ElseIf TypeOf m_GeoData Is Case1Dot3SlabGeometrie Then
            Dim slgData As Case1Dot3SlabGeometrie = CType(m_GeoData, Case1Dot3SlabGeometrie)
            slgData.Count = CInt(CountNumEdit.Value)
        End If
    End Sub

    ''' <summary>
    ''' Text is taken as a value in the current slab unit. CDbl parses it with the current culture
    ''' and throws when it is not numeric.
    ''' </summary>
    Private Sub B12NumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B12NumEdit.Validated
        If TypeOf m_GeoData Is Case1Dot2SlabGeometrie Then
            Dim slgData As Case1Dot2SlabGeometrie = CType(m_GeoData, Case1Dot2SlabGeometrie)
            slgData.B(locAppMeasureUnit.SlabLinearUnit) = CDbl(B12NumEdit.Text)
        End If
    End Sub

    ''' <summary>
    ''' TypeOf also matches types derived from Case2SlabGeometrie, so B, L, tx and ty are written
    ''' for any such case.
    ''' </summary>
    Private Sub BNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BNumEdit.Validated
        If TypeOf m_GeoData Is Case2SlabGeometrie Then
            Dim slgData As Case2SlabGeometrie = CType(m_GeoData, Case2SlabGeometrie)
            slgData.B(locAppMeasureUnit.SlabLinearUnit) = CDbl(BNumEdit.Text)
        End If
    End Sub

    Private Sub LNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LNumEdit.Validated
        If TypeOf m_GeoData Is Case2SlabGeometrie Then
            Dim slgData As Case2SlabGeometrie = CType(m_GeoData, Case2SlabGeometrie)
            slgData.L(locAppMeasureUnit.SlabLinearUnit) = CDbl(LNumEdit.Text)
        End If
    End Sub

    ''' <summary>
    ''' Same write-back as B and L; the edit is disabled while ty is forced for HIT2 Case2.
    ''' </summary>
    Private Sub tyNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tyNumEdit.Validated
        If TypeOf m_GeoData Is Case2SlabGeometrie Then
            Dim slgData As Case2SlabGeometrie = CType(m_GeoData, Case2SlabGeometrie)
            slgData.ty(locAppMeasureUnit.SlabLinearUnit) = CDbl(tyNumEdit.Text)
        End If
    End Sub

    Private Sub txNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txNumEdit.Validated
        If TypeOf m_GeoData Is Case2SlabGeometrie Then
            Dim slgData As Case2SlabGeometrie = CType(m_GeoData, Case2SlabGeometrie)
            slgData.tx(locAppMeasureUnit.SlabLinearUnit) = CDbl(txNumEdit.Text)
        End If
    End Sub

    ''' <summary>
    ''' Lk is written only when the geometry is Case3 or derives from it.
    ''' </summary>
    Private Sub LkNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LkNumEdit.Validated
        If TypeOf m_GeoData Is Case3SlabGeometrie Then
            Dim slgData As Case3SlabGeometrie = CType(m_GeoData, Case3SlabGeometrie)
            slgData.Lk(locAppMeasureUnit.SlabLinearUnit) = CDbl(LkNumEdit.Text)
        End If
    End Sub

    ''' <summary>
    ''' Lkx and Lky are written only when the geometry is Case5 or derives from it.
    ''' </summary>
    Private Sub LkxNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LkxNumEdit.Validated
        If TypeOf m_GeoData Is Case5SlabGeometrie Then
            Dim slgData As Case5SlabGeometrie = CType(m_GeoData, Case5SlabGeometrie)
            slgData.Lkx(locAppMeasureUnit.SlabLinearUnit) = CDbl(LkxNumEdit.Text)
        End If
    End Sub

    Private Sub LkyNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LkyNumEdit.Validated
        If TypeOf m_GeoData Is Case5SlabGeometrie Then
            Dim slgData As Case5SlabGeometrie = CType(m_GeoData, Case5SlabGeometrie)
            slgData.Lky(locAppMeasureUnit.SlabLinearUnit) = CDbl(LkyNumEdit.Text)
        End If
    End Sub

    ''' <summary>
    ''' LSt is written only when the geometry is Case6 or derives from it.
    ''' </summary>
    Private Sub LstNumEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstNumEdit.Validated
        If TypeOf m_GeoData Is Case6SlabGeometrie Then
            Dim slgData As Case6SlabGeometrie = CType(m_GeoData, Case6SlabGeometrie)
            slgData.LSt(locAppMeasureUnit.SlabLinearUnit) = CDbl(LstNumEdit.Text)
        End If
    End Sub


#End Region

    Private Sub frmGeoSlabInput_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Pairs with the Attach and AddHandler in the constructor.
        ViewController.Detach(Me)
        If m_LanguageService IsNot Nothing Then
            RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Meets IAllControlsValidating without any checks and leaves e.Cancel as it was received.
    ''' </summary>
    Public Sub Validating(sender As Object, e As CancelEventArgs) Implements IAllControlsValidating.Validating

    End Sub

    ''' <summary>
    ''' Sets the notation and index of the cover labels to match the cover panels SetView shows for
    ''' the current geometry case.
    ''' </summary>
    Protected Overrides Sub RefreshTVName()
        If Not Object.ReferenceEquals(Me.m_GeoData, Nothing) Then

            Select Case Me.m_GeoData.GetType.Name
                ' Cases 3, 4 and 5, which show both cover panels, label the first cover as the x
                ' direction and fill the y label. Other cases use the plain nomC notation and
                ' leave the y label unchanged.
                Case GetType(Case3SlabGeometrie).Name, GetType(Case4SlabGeometrie).Name, GetType(Case5SlabGeometrie).Name
                    NomCLabel.TextNotation = TVName.getName("nomCx")
                    NomCLabel.TextIndex = TVName.getIndex("nomCx")
                    NomCyLabel.TextNotation = TVName.getName("nomCy")
                    NomCyLabel.TextIndex = TVName.getIndex("nomCy")
                Case Else
                    NomCLabel.TextNotation = TVName.getName("nomC")
                    NomCLabel.TextIndex = TVName.getIndex("nomC")
            End Select

        End If
    End Sub

    ''' <summary>
    ''' After a culture change, re-applies localized resources to SlabGeoPanel and then rewrites
    ''' every value from the model's current slab geometry.
    ''' </summary>
    Private Sub CultureChanged(sender As Object, e As EventArgs)
        m_LanguageService.ApplyResources(New System.ComponentModel.ComponentResourceManager(Me.[GetType]), SlabGeoPanel, m_LanguageService.Culture, True)

        Dim model As HitPosition = CType(ViewController.Model, HitPosition)
        ' Passes False so the stored covers stay selected instead of the code default.
        RefreshAllValues(model.Geometry.GetComponent(Of CaseSlabGeomerie), False)
    End Sub

End Class
