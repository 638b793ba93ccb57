' Shows the current model position's partial safety factor object in a Windows Forms view and
' writes the user's edits back into it. SetView chooses which editor panels sit in
' PSFContainerPanel, based on the factor's concrete type. RefreshAllValues then stores the object
' in _data and copies its values into those editors. Every Validating handler writes a single
' editor value back into _data by casting it to the subtype that owns that field. The view reloads
' when the controller reports a new model or design code, when the language changes, and when an
' embedding view calls GetPanel.
Imports HIT.Services
Imports HIT.Contract
Imports HIT.Project

Imports SellaVia.Common
Imports SellaVia.Services
Imports SellaVia.Windows
Imports SellaVia.Log
Imports System.ComponentModel

''' <summary>
''' 部分分项系数视图类
''' </summary>
''' <remarks></remarks>
Public Class frmPartialSafetyFactors
    Inherits frmViewBase
    Implements SellaVia.Common.IView

#Region "Fields"
    ''' <summary>
    ''' The factor object currently on screen, assigned only by RefreshAllValues. Every edit handler
    ''' casts it to a specific subtype, so it must hold that subtype whenever the matching editor
    ''' can be validated.
    ''' </summary>
    Private _data As PartialSafetyFactor = Nothing
    Private m_LanguageService As ILanguageService
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()

        '此调用是设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
        ViewController.Attach(Me)
        ' These two preset snow factors are formatted with one decimal in the current culture,
        ' giving "0.8" and "1.0" where the decimal separator is a dot. Other values can still be
        ' typed, subject to the KeyPress check.
        Me.mueSnowComboBox.Items.Add(0.8.ToString("N1"))
        Me.mueSnowComboBox.Items.Add(1.0F.ToString("N1"))

        ' If no language service is registered, the form never subscribes to culture changes and
        ' keeps its design-time texts.
        m_LanguageService = DirectCast(ApplicationServices.GetInstance().GetService(GetType(ILanguageService)), ILanguageService)
        If Not (m_LanguageService Is Nothing) Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub

#End Region

#Region "Functions"
    ''' <summary>
    ''' 获取PSF视图
    ''' </summary>
    ''' <typeparam name="T">视图类的类型T</typeparam>    
    ''' <param name="CompList">数据列表</param>    
    ''' <returns>视图面板</returns>    
    ''' <remarks>返回一个面板用于集成在其他视图中。</remarks>    
    Public Function GetPanel(Of T)(ByVal CompList As List(Of ILoadData)) As Panel
        ' Returns Nothing for a null list or when no item matches. TypeOf ... Is T also matches
        ' types derived from T, and only the first match is used. Layout runs before values are
        ' filled. The returned panel is always this form's own PSFContainerPanel, which the caller
        ' embeds elsewhere.
        If CompList Is Nothing Then Return Nothing
        For iIndex As Int32 = 0 To CompList.Count - 1
            If TypeOf CompList.Item(iIndex) Is T Then
                Me.SetView(CompList.Item(iIndex))
                Me.RefreshAllValues(CompList.Item(iIndex))
                Return Me.PSFContainerPanel
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 设置PSF视图.
    ''' </summary>
    ''' <param name="PSF">PartialSafetyFactor</param>    
    ''' <remarks>分组显示控件。</remarks>
    Private Sub SetView(ByVal PSF As PartialSafetyFactor)
        ' Every panel is placed directly under DefaultPSFPanel, except the Swedish one, which is
        ' stacked under gpPSFPanel. A panel the current type does not need is moved back onto the
        ' form itself, so it leaves the container. These checks compare exact runtime types,
        ' except the PL check, which uses TypeOf and therefore also accepts derived types.
        If PSF.GetType() Is GetType(PartialSafetyFactor_gp) Or PSF.GetType() Is GetType(PartialSafetyFactor_SIA) Then
            Me.gpPSFPanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.gpPSFPanel.Parent = Me.PSFContainerPanel
            Me.gpPSFPanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, DefaultPSFPanel.Top + DefaultPSFPanel.Height)
        End If
        ' gpPSFPanel is positioned first because PSFswePanel's top is computed from gpPSFPanel's
        ' top plus its height.
        If PSF.GetType() Is GetType(PartialSafetyFactor_SWE) Then
            Me.gpPSFPanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.gpPSFPanel.Parent = Me.PSFContainerPanel
            Me.gpPSFPanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, DefaultPSFPanel.Top + DefaultPSFPanel.Height)
            Me.PSFswePanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.PSFswePanel.Parent = Me.PSFContainerPanel
            Me.PSFswePanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, gpPSFPanel.Top + gpPSFPanel.Height)
        Else
            ' Parking the panel on the form removes it from the container without disposing it, so
            ' it can be shown again for a later factor.
            If Me.PSFswePanel.Parent Is Me.PSFContainerPanel Then Me.PSFswePanel.Parent = Me
        End If
        If PSF.GetType() Is GetType(PartialSafetyFactor_SWEEC2) Then
            Me.gpPSFPanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.gpPSFPanel.Parent = Me.PSFContainerPanel
            Me.gpPSFPanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, DefaultPSFPanel.Top + DefaultPSFPanel.Height)
        End If
        If PSF.GetType() Is GetType(PartialSafetyFactor_NL) Then
            ' gpPSFPanel may still be in the container from an earlier factor type, so it is taken
            ' out before the NL panel takes its place.
            If gpPSFPanel.Parent Is PSFContainerPanel Then gpPSFPanel.Parent = Me
            Me.NLPSFPanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.NLPSFPanel.Parent = Me.PSFContainerPanel
            Me.NLPSFPanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, DefaultPSFPanel.Top + DefaultPSFPanel.Height)
        Else
            If Me.NLPSFPanel.Parent Is Me.PSFContainerPanel Then Me.NLPSFPanel.Parent = Me
        End If
        ' NLHIT2 gets its own panel here. The exact-type NL check above still parks the NL panel
        ' for NLHIT2 objects.
        If PSF.GetType() Is GetType(PartialSafetyFactor_NLHIT2) Then
            If gpPSFPanel.Parent Is PSFContainerPanel Then gpPSFPanel.Parent = Me
            Me.NLHIT22PSFPanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.NLHIT22PSFPanel.Parent = Me.PSFContainerPanel
            Me.NLHIT22PSFPanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, DefaultPSFPanel.Top + DefaultPSFPanel.Height)
        Else
            If Me.NLHIT22PSFPanel.Parent Is Me.PSFContainerPanel Then Me.NLHIT22PSFPanel.Parent = Me
        End If
        If TypeOf PSF Is PartialSafetyFactor_PL Then
            If gpPSFPanel.Parent Is PSFContainerPanel Then gpPSFPanel.Parent = Me
            Me.PLPSFPanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.PLPSFPanel.Parent = Me.PSFContainerPanel
            Me.PLPSFPanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, DefaultPSFPanel.Top + DefaultPSFPanel.Height)
        Else
            If Me.PLPSFPanel.Parent Is Me.PSFContainerPanel Then Me.PLPSFPanel.Parent = Me
        End If
        If PSF.GetType() Is GetType(PartialSafetyFactor_US) Then
            If gpPSFPanel.Parent Is PSFContainerPanel Then gpPSFPanel.Parent = Me
            Me.gpsnowPSFPanel.Width = Me.PSFContainerPanel.ClientSize.Width
            Me.gpsnowPSFPanel.Parent = Me.PSFContainerPanel
            Me.gpsnowPSFPanel.Location = New System.Drawing.Point(DefaultPSFPanel.Left, DefaultPSFPanel.Top + DefaultPSFPanel.Height)
        Else
            If Me.gpsnowPSFPanel.Parent Is Me.PSFContainerPanel Then Me.gpsnowPSFPanel.Parent = Me
        End If
    End Sub
#End Region

#Region "Controller"
    ''' <summary>
    ''' 实现PropertyChanged事件，事件会在Model层改变的时候引发，同时通知View进行改变.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        Try
            Select Case e.PropertyName
                ' Only a whole-model replacement or a design code change triggers a reload; other
                ' property names are ignored. With no factor, the layout is left as it is, but
                ' RefreshAllValues still runs so the container gets disabled.
                Case "IModel", "GeneralStatements.DesignCode"
                    Dim Position As HitPosition = ViewController.Model
                    Dim psf As PartialSafetyFactor = Position.Loads.GetComponent(Of PartialSafetyFactor)
                    If psf IsNot Nothing Then SetView(psf)
                    RefreshAllValues(psf)

            End Select
        Catch ex As Exception
            ' Failures are logged together with the XML of the current position and not rethrown,
            ' so the view can be left partly updated.
            LogWriter.Write(ELogType.Error, ex, ApplicationServices.getSingletonService(Of IDataElementService).Root.GetDataXML(CType(DirectCast(ApplicationServices.GetInstance().GetService(GetType(IViewController)), IViewController).Model, HitPosition)))
        End Try

    End Sub
#End Region

#Region "显示模型结构属性"
    ''' <summary>
    ''' 将模型数据更新到界面.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshAllValues(ByVal data As PartialSafetyFactor)
        ' _data is assigned before the radio buttons change, because their CheckedChanged handler
        ' writes DefaultValues into _data.
        Me.PSFContainerPanel.Enabled = data IsNot Nothing
        _data = data
        If data Is Nothing Then Exit Sub
        ' Setting Checked can raise CheckedChanged, which stores DefaultValues and, in default
        ' mode, calls this method again. The second call sets Checked to the value it already has,
        ' so no further event fires and the recursion stops.
        Me.PSFDefaultRadioButton.Checked = data.DefaultValues
        Me.PSFfreeRadioButton.Checked = Not Me.PSFDefaultRadioButton.Checked
        ' TypeOf matches PartialSafetyFactor_gp and any type derived from it. The "0.0###" format
        ' shows one to four decimals, for example 1 becomes "1.0", 1.35 stays "1.35" and 1.23456
        ' becomes "1.2346".
        If TypeOf data Is PartialSafetyFactor_gp Then
            Dim psf_gp As PartialSafetyFactor_gp = data
            Me.gNumEditNL.Text = psf_gp.g.ToString("0.0###")
            Me.pNumEditNL.Text = psf_gp.p.ToString("0.0###")
        End If
        If TypeOf data Is PartialSafetyFactor_SWE Then
            Dim psf_swe As PartialSafetyFactor_SWE = data
            ' Assigning Text to SaftyClassComboBox can select a matching item and raise
            ' SelectedIndexChanged, which writes the class back and recomputes the GammaM label.
            Me.mueSnowComboBox.Text = psf_swe.MueSnow.ToString("0.0###")
            Me.SaftyClassComboBox.Text = psf_swe.SaftyClass.ToString
            SetSWEGammaM()
        End If
        ' The exact type check limits these editors to NL objects. NLHIT2 objects fill their own
        ' set of editors below.
        If data.GetType Is GetType(PartialSafetyFactor_NL) Then
            Dim psf_nl As PartialSafetyFactor_NL = data
            Me.gNLNumEditNL.Text = CType(psf_nl, PartialSafetyFactor_gp).g.ToString("0.0###")
            Me.ggNLNumEditNL.Text = psf_nl.gg.ToString("0.0###")
            Me.pNLNumEditNL.Text = CType(psf_nl, PartialSafetyFactor_gp).p.ToString("0.0###")
            Me.mfNLNumEditNL.Text = psf_nl.mf.ToString("0.0###")
        End If
        If data.GetType Is GetType(PartialSafetyFactor_NLHIT2) Then
            Dim psf_nlhit2 As PartialSafetyFactor_NLHIT2 = data
            Me.gNLNumEditNL2.Text = CType(psf_nlhit2, PartialSafetyFactor_gp).g.ToString("0.0###")
            Me.ggNLNumEditNL2.Text = CType(psf_nlhit2, PartialSafetyFactor_NL).gg.ToString("0.0###")
            Me.pNLNumEditNL2.Text = CType(psf_nlhit2, PartialSafetyFactor_gp).p.ToString("0.0###")
            Me.mfNLNumEditNL2.Text = CType(psf_nlhit2, PartialSafetyFactor_NL).mf.ToString("0.0###")
            Me.psiNLNumEditNL2.Text = psf_nlhit2.Psi.ToString("0.0###")
        End If
        If TypeOf data Is PartialSafetyFactor_PL Then
            Dim psf_PL As PartialSafetyFactor_PL = data
            Me.gSlabPLNumEditNL.Text = psf_PL.gSlab.ToString("0.0###")
            Me.CoverPLNumEditNL.Text = psf_PL.Cover.ToString("0.0###")
            Me.BalustradePLNumEditNL.Text = psf_PL.Balustrade.ToString("0.0###")
            Me.pSlabPLNumEditNL.Text = psf_PL.pSlab.ToString("0.0###")
            Me.mRPLNumEditNL.Text = psf_PL.mR.ToString("0.0###")
            Me.ExLineLoadsPLNumEditNL.Text = psf_PL.ExLineLoads.ToString("0.0###")
        End If
        If TypeOf data Is PartialSafetyFactor_US Then
            Dim psf_us As PartialSafetyFactor_US = data
            Me.gNumEditNL_US.Text = CType(psf_us, PartialSafetyFactor_gp).g.ToString("0.0###")
            Me.pNumEditNL_US.Text = CType(psf_us, PartialSafetyFactor_gp).p.ToString("0.0###")
            Me.snowNumEditNL_US.Text = psf_us.Snow.ToString("0.0###")
        End If
        ' Enabled states are applied last, after the values are shown, so they follow the final
        ' radio button state.
        ControlsEnabled()
    End Sub
    ''' <summary>
    ''' Both radio buttons share this handler. Every call reads PSFDefaultRadioButton, so all of
    ''' them store the same DefaultValues. Switching to default reloads the editors from the object.
    ''' </summary>
    Private Sub PSFDefaultRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PSFDefaultRadioButton.CheckedChanged, PSFfreeRadioButton.CheckedChanged
        ControlsEnabled()
        _data.DefaultValues = Me.PSFDefaultRadioButton.Checked
        If _data.DefaultValues Then RefreshAllValues(_data)
    End Sub
    ''' <summary>
    ''' In SWE mode the snow factor combo follows free mode like the numeric editors, while the
    ''' safety class combo stays enabled in both modes.
    ''' </summary>
    Private Sub ControlsEnabled()
        Me.SetControls_Enabled(PSFContainerPanel)
        If _data.GetType() Is GetType(PartialSafetyFactor_SWE) Then
            Me.mueSnowComboBox.Enabled = Me.PSFfreeRadioButton.Checked
            Me.SaftyClassComboBox.Enabled = True
        End If
   
    End Sub
    ''' <summary>
    ''' Recurses into every child that is not a NumEditNL. Only panels currently inside the
    ''' container are reached, so parked panels keep their previous Enabled state.
    ''' </summary>
    Private Sub SetControls_Enabled(ByVal container As Control)
        For Each ctrl As Control In container.Controls
            If TypeOf ctrl Is NumEditNL Then
                CType(ctrl, NumEditNL).Enabled = Me.PSFfreeRadioButton.Checked
            Else
                SetControls_Enabled(ctrl)
            End If
        Next
    End Sub
#End Region

#Region "德国"
    Private Sub SaftyClassComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaftyClassComboBox.SelectedIndexChanged
        ' CByte throws if the combo text is not a whole number from 0 to 255. GammaM is read back
        ' from the model after the class changes, so the label follows it.
        DirectCast(_data, PartialSafetyFactor_SWE).SaftyClass = CByte(SaftyClassComboBox.Text)
        SetSWEGammaM()
    End Sub
    Private Sub SetSWEGammaM()
        ' GammaM is shown with two decimals, for example 1.1 displays as "1.10".
        Me.GammaMLabel.Text = DirectCast(_data, PartialSafetyFactor_SWE).GammaM.ToString("N2")
    End Sub
    Private Sub mueSnowComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mueSnowComboBox.KeyPress
        ' Control keys such as Backspace always pass. Any other key is rejected when the current
        ' text with the key appended at the end does not parse as a Decimal: "0.8" plus "5" gives
        ' "0.85" and is accepted, while "0.8" plus "x" is blocked. The caret position and any
        ' selection are not considered.
        If Char.IsControl(e.KeyChar) Then Exit Sub
        Dim v As Decimal
        e.Handled = Not Decimal.TryParse(Me.mueSnowComboBox.Text & e.KeyChar, v)
    End Sub
    Private Sub gNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gNumEditNL.Validating, gNLNumEditNL.Validating, gNumEditNL_US.Validating
        ' One handler serves three editors, so the value is read from sender. The cast to
        ' PartialSafetyFactor_gp must succeed for the gp, NL and US objects those editors belong
        ' to.
        CType(_data, PartialSafetyFactor_gp).g = CType(sender, NumEditNL).Value
    End Sub
    Private Sub pNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pNumEditNL.Validating, pNLNumEditNL.Validating, pNumEditNL_US.Validating
        CType(_data, PartialSafetyFactor_gp).p = CType(sender, NumEditNL).Value
    End Sub
    Private Sub mueSnowComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mueSnowComboBox.Validating
        ' Double.TryParse converts with the current culture, matching the check in the KeyPress handler.
        Dim v As Double
        ' Unparsable text is replaced by the stored value, so the combo never keeps text that the
        ' model did not accept.
        If Double.TryParse(Me.mueSnowComboBox.Text, v) Then
            CType(_data, PartialSafetyFactor_SWE).MueSnow = v
        Else
            Me.mueSnowComboBox.Text = CType(_data, PartialSafetyFactor_SWE).MueSnow.ToString("0.0###")
        End If
    End Sub
    Private Sub ggNLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ggNLNumEditNL.Validating
        ' These NL handlers and the PL handlers below throw InvalidCastException if _data is not
        ' of the subtype named in the cast.
        CType(_data, PartialSafetyFactor_NL).gg = Me.ggNLNumEditNL.Value
    End Sub
    Private Sub mfNLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mfNLNumEditNL.Validating
        CType(_data, PartialSafetyFactor_NL).mf = Me.mfNLNumEditNL.Value
    End Sub
    Private Sub gSlabPLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gSlabPLNumEditNL.Validating
        CType(_data, PartialSafetyFactor_PL).gSlab = Me.gSlabPLNumEditNL.Value
    End Sub
    Private Sub CoverPLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CoverPLNumEditNL.Validating
        CType(_data, PartialSafetyFactor_PL).Cover = Me.CoverPLNumEditNL.Value
    End Sub
    Private Sub BalustradePLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BalustradePLNumEditNL.Validating
        CType(_data, PartialSafetyFactor_PL).Balustrade = Me.BalustradePLNumEditNL.Value
    End Sub
    Private Sub pSlabPLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pSlabPLNumEditNL.Validating
        CType(_data, PartialSafetyFactor_PL).pSlab = Me.pSlabPLNumEditNL.Value
    End Sub
    Private Sub mRPLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mRPLNumEditNL.Validating
        CType(_data, PartialSafetyFactor_PL).mR = Me.mRPLNumEditNL.Value
    End Sub
    Private Sub ExLineLoadsPLNumEditNL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ExLineLoadsPLNumEditNL.Validating
        CType(_data, PartialSafetyFactor_PL).ExLineLoads = Me.ExLineLoadsPLNumEditNL.Value
    End Sub
#End Region

#Region "Button Event"

    Private Sub TSFBackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSFBackButton.Click
        ' PSFTabPage's parent must be a TabControl. On the first tab the button does nothing.
        Dim tabControl As TabControl = CType(Me.PSFTabPage.Parent, TabControl)
        If tabControl.SelectedIndex > 0 Then tabControl.SelectedIndex -= 1
    End Sub

    Private Sub PSFContinueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PSFContinueButton.Click
        Dim tabControl As TabControl = CType(Me.PSFTabPage.Parent, TabControl)
        ' Before the last tab the button only advances. On the last tab the button is repainted,
        ' and then the registered calculation service, if any, is started.
        If tabControl.SelectedIndex < tabControl.TabCount - 1 Then
            tabControl.SelectedIndex += 1
        Else
            DirectCast(sender, Button).Refresh()
            Dim calc As ICalculation = DirectCast(ApplicationServices.GetInstance().GetService(GetType(ICalculation)), ICalculation)
            If calc IsNot Nothing Then calc.Start()
        End If
    End Sub
#End Region

#Region "新瑞典法NLHIT2"
    Private Sub gNumEditNLHIT2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gNLNumEditNL2.Validating
        ' The inner cast makes sure _data is an NLHIT2 object before the inherited g property is
        ' written through the outer cast.
        CType(CType(_data, PartialSafetyFactor_NLHIT2), PartialSafetyFactor_gp).g = Me.gNLNumEditNL2.Value
    End Sub
    Private Sub ggNLNumEditNLHIT2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ggNLNumEditNL2.Validating
        CType(CType(_data, PartialSafetyFactor_NLHIT2), PartialSafetyFactor_NL).gg = Me.ggNLNumEditNL2.Value
    End Sub
    Private Sub pNumEditNLHIT2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pNLNumEditNL2.Validating
        CType(CType(_data, PartialSafetyFactor_NLHIT2), PartialSafetyFactor_gp).p = Me.pNLNumEditNL2.Value
    End Sub
    Private Sub mfNLNumEditNLHIT2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mfNLNumEditNL2.Validating
        Dim psf As PartialSafetyFactor_NL = CType(_data, PartialSafetyFactor_NLHIT2)
        psf.mf = Me.mfNLNumEditNL2.Value
    End Sub
    Private Sub psifNLNumEditNLHIT2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles psiNLNumEditNL2.Validating
        ' Psi is written only through this NLHIT2 handler, from psiNLNumEditNL2.
        Dim psf As PartialSafetyFactor_NLHIT2 = CType(_data, PartialSafetyFactor_NLHIT2)
        psf.Psi = Me.psiNLNumEditNL2.Value
    End Sub
    Private Sub snowNumEditNL_US_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles snowNumEditNL_US.Validating
        ' Snow is written only through this US handler; US g and p share the common gp handlers
        ' above.
        DirectCast(_data, PartialSafetyFactor_US).Snow = Me.snowNumEditNL_US.Value
    End Sub
#End Region

#Region "CultureChanged"
    Private Sub CultureChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Resources for this form type are applied to PSFTabPage and to the form in the new
        ' culture. Values are then reloaded from the current model position, so the editors show
        ' model data again after the texts change.
        Dim res As New ComponentModel.ComponentResourceManager(Me.GetType)
        m_LanguageService.ApplyResources(res, PSFTabPage, m_LanguageService.Culture, True)
        m_LanguageService.ApplyResources(res, Me, m_LanguageService.Culture, True)
        Dim Position As HitPosition = ViewController.Model
        RefreshAllValues(Position.Loads.GetComponent(Of PartialSafetyFactor))
    End Sub
#End Region

End Class
