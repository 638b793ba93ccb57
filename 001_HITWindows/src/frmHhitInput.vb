' Shows and edits the hHIT geometry values of the current position: the hHIT height chosen from a
' drop-down, and h and v typed into two numeric boxes. Model change notifications reach
' ModelPropertyChanged, which reloads the geometry through RefreshAllValues and FillhHitComboBox.
' User edits flow back through the selection and Validating handlers into m_hHit. The DoNotRefresh
' flag is shared by these paths, so that filling or selecting in code does not re-enter the
' selection handler. Changing h also recomputes the automatic slab dead load in SetDeadLoad.
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports System.ComponentModel
Imports HIT.Contract
Imports HIT.Project

Partial Public Class frmHhitInput
    Inherits HIT.Windows.frmViewBase
    Implements IView, IAllControlsValidating

    ''' <summary>
    ''' Geometry component currently shown. RefreshAllValues sets it, and each handler writes user
    ''' input straight into it.
    ''' </summary>
    Private m_hHit As hHitGeometry = Nothing
    Private m_ValidatingValues As SellaVia.Validating.IValidatingValues

    ''' <summary>
    ''' True until the first full model refresh has run, so that RefreshMearsureUnits is called only
    ''' on that first refresh.
    ''' </summary>
    Private m_IsInit As Boolean = True
    Private m_LanguageService As ILanguageService


    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ViewController.Attach(Me)
        ' In MB program mode, hHIT and h can be seen but not edited.
        hHitComboBox.Enabled = Not IsMBControled
        hNumEdit.Enabled = Not IsMBControled

        Dim controller As HIT.Contract.IValidatingController = CType(HIT.Services.ApplicationServices.GetInstance().GetService(GetType(HIT.Contract.IValidatingController)), HIT.Contract.IValidatingController)
        ' When no validating controller is registered, m_ValidatingValues stays Nothing.
        If Not controller Is Nothing Then
            Me.m_ValidatingValues = controller.ValidatingValues
        End If

        hHITLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.hHITLinearUnit.Symbol)
        hLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
        vLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)

        m_LanguageService = CType(HIT.Services.ApplicationServices.GetInstance().GetService(GetType(ILanguageService)), ILanguageService)
        If Not (m_LanguageService Is Nothing) Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
        ' Subscribes to culture changes so that texts and values are reloaded; FormClosing removes
        ' this handler again.
        m_IsInit = True
    End Sub

    Protected ReadOnly Property IsMBControled() As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.MB
        End Get
    End Property

    ''' <summary>
    ''' Builds the hHIT choices in centimetres and then selects the entry that matches the model. It
    ''' returns early when the design code or geometry case is still empty.
    ''' </summary>
    Private Sub FillhHitComboBox()
        Dim position As HitPosition = ViewController.Model

        If (position.GeneralStatements.DesignCode.Length = 0) Or (position.Geometry.GeometryCase.Length = 0) Then Exit Sub
        Dim stepsize As Integer = 1
        Dim from As Integer, _to As Integer
        m_ValidatingValues.GetRange("hHIT", position.GeneralStatements.DesignCode, position.Geometry.GeometryCase, from, _to)

        ' The range from GetRange is divided by ten and then used as centimetres. For example, 60
        ' and 250 give 6 to 25; CInt rounds halves to even.
        from = CInt(from / 10)

        _to = CInt(_to / 10)

        ' Case1_3 ignores the validated range and offers 18, 20, …, 28 cm.
        If position.Geometry.GeometryCase = "Case1_3" Then
            from = 18
            _to = 28
            stepsize = 2
        End If


        hHitComboBox.Items.Clear()
        If locAppMeasureUnit.hHITLinearUnit.Symbol = Linear.cm.Symbol Then
            For i As Integer = from To _to Step stepsize
                hHitComboBox.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(i, Linear.cm, locAppMeasureUnit.hHITLinearUnit), EVarNameID.hHIT))
            Next
        Else
            ' For a non-centimetre unit, each entry pairs the converted text with its centimetre
            ' value, so that it can be shown as "value (cm)".
            Dim lst As New List(Of Tuple(Of String, String))()


            For i As Integer = from To _to Step stepsize
                Dim str As String = locAppMeasureUnit.ValueToStringWithFormat(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(i, Linear.cm, locAppMeasureUnit.hHITLinearUnit), EVarNameID.hHIT)
                Dim str1 As String = i.ToString("0")
                lst.Add(New Tuple(Of String, String)(str, str1))
            Next

            Dim k As Integer = lst.Max(Function(t) t.Item1.Length)
            For Each el In lst
                ' Each label is padded on the left by twice its shortfall against the longest
                ' label, then two spaces are added. For example, with longest length 5, "2.4"
                ' (length 3) becomes seven characters before " (6)" is appended.
                Dim m As Integer = (el.Item1.Length + ((k - el.Item1.Length) * 2))
                Dim m1 As Integer = m + 2
                hHitComboBox.Items.Add(String.Format("{0} ({1})", el.Item1.PadLeft(m).PadRight(m1), el.Item2))
            Next
        End If


        If hHitComboBox.Items.Count > 0 Then


            If position.Geometry.GeometryCase = "Case1_3" Then
                ' DoNotRefresh is cleared so that the selection below runs the change handler and
                ' writes the matching h. The caller's value is restored afterwards.
                Dim old = DoNotRefresh
                DoNotRefresh = False
                Dim val As Integer = CInt(Math.Round(m_hHit.hHIT(Linear.cm), 0))

                If val < from Then
                    hHitComboBox.SelectedIndex = 0
                ElseIf val > _to Then
                    hHitComboBox.SelectedIndex = hHitComboBox.Items.Count - 1
                Else
                    ' Entries are 2 cm apart. For example, 23 cm gives (23-18)\2 = 2, which
                    ' selects 22 cm; values outside 18–28 are clamped to the first or last entry.
                    hHitComboBox.SelectedIndex = (val - from) \ 2
                End If
                DoNotRefresh = old
                Exit Sub
            End If
            ' Offset of the model's hHIT from the first entry. When it is above the range, the
            ' last entry is selected.
            Dim value = CInt(Math.Round(m_hHit.hHIT(Linear.cm), 0)) - from
            If value > -1 Then
                hHitComboBox.SelectedIndex = Math.Min(value, hHitComboBox.Items.Count - 1)
            Else
                Dim old = DoNotRefresh
                DoNotRefresh = False
                ' When hHIT lies below the range, the third entry (or the last one, if there are
                ' fewer) is selected. With refresh enabled, the handler then pushes that height
                ' into the model.
                hHitComboBox.SelectedIndex = Math.Min(2, hHitComboBox.Items.Count - 1)

                DoNotRefresh = old
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns the hHIT panel, docked at the top, when any element of the list is of type T. It
    ''' returns Nothing for a null list or when no element matches.
    ''' </summary>
    Public Function GetPanel(Of T)(ByVal CompList As List(Of IGeoData)) As System.Windows.Forms.Panel
        If CompList Is Nothing Then
            Return Nothing
        Else
            For i As Integer = 0 To CompList.Count - 1
                If TypeOf CompList.Item(i) Is T Then
                    hHitPanel.AutoSize = True
                    hHitPanel.Dock = DockStyle.Top
                    Return hHitPanel
                End If
            Next
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Loads every control from an hHitGeometry while DoNotRefresh is set, so that filling the
    ''' combo box does not write back into the model. Any other data type is ignored.
    ''' </summary>
    Private Sub RefreshAllValues(ByVal data As IGeoData)
        If data Is Nothing Then Exit Sub
        Dim position As HitPosition = ViewController.Model

        Dim hide As Boolean = position.Geometry.GeometryCase = "Case1_3"

        If TypeOf data Is hHitGeometry Then
            DoNotRefresh = True
            m_hHit = CType(data, hHitGeometry)
            FillhHitComboBox()
            hHitComboBox.Text = locAppMeasureUnit.ValueToStringWithFormat(m_hHit.hHIT(locAppMeasureUnit.hHITLinearUnit), EVarNameID.hHIT)
            hNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_hHit.h(locAppMeasureUnit.MainLinearUnit), EVarNameID.h)
            vNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_hHit.v(locAppMeasureUnit.MainLinearUnit), EVarNameID.v)

            ' The h and v inputs are hidden for Case1_3.
            hContainerPanel.Visible = Not hide
            vContainerPanel.Visible = Not hide

            DoNotRefresh = False
        End If

    End Sub

    ''' <summary>
    ''' Maps the chosen index back to centimetres with the same range logic as FillhHitComboBox, and
    ''' stores it as h. hHIT is set last, after the view controller is re-enabled.
    ''' </summary>
    Private Sub hHitComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles hHitComboBox.SelectedIndexChanged
        If DoNotRefresh = True Then Exit Sub
        Dim oldEnable As Boolean = ViewController.Enabled
        ViewController.Enabled = False
        Dim stepsize As Integer = 1
        Dim from As Integer, _to As Integer
        Dim position As HitPosition = ViewController.Model
        m_ValidatingValues.GetRange("hHIT", position.GeneralStatements.DesignCode, position.Geometry.GeometryCase, from, _to)

        from = CInt(from / 10)

        _to = CInt(_to / 10)

        If position.Geometry.GeometryCase = "Case1_3" Then
            from = 18
            _to = 28
            stepsize = 2
        End If

        Dim v As Double = from + hHitComboBox.SelectedIndex * stepsize
        m_hHit.h(Linear.cm) = v
        hNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_hHit.h(locAppMeasureUnit.MainLinearUnit), EVarNameID.h)
        SetDeadLoad()
        ' If the formatted h text, converted back to cm, is smaller than the stored h, h is
        ' rounded up using one decimal fewer than the text shows. The stored h is then never above
        ' the displayed value.
        If MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(CDbl(hNumEdit.Text), locAppMeasureUnit.MainLinearUnit, Linear.cm) < m_hHit.h(Linear.cm) Then
            Dim decimals As Integer = GetDecimals(hNumEdit.Text)
            m_hHit.h(locAppMeasureUnit.MainLinearUnit) = SellaVia.Math.MathPlus.RoundUp(CDbl(hNumEdit.Text), decimals - 1)
            hNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_hHit.h(locAppMeasureUnit.MainLinearUnit), EVarNameID.h)
        End If

        ViewController.Enabled = oldEnable
        m_hHit.hHIT(Linear.cm) = CInt(v)

    End Sub
    ''' <summary>
    ''' Counts the characters after the culture's currency decimal separator, so "12.35" gives 2. If
    ''' there is no separator, IndexOf gives -1 and the whole length is returned.
    ''' </summary>
    Private Function GetDecimals(ByVal s As String) As Integer
        s = s.Substring(s.IndexOf(System.Threading.Thread.CurrentThread.CurrentUICulture.NumberFormat.CurrencyDecimalSeparator) + 1)
        Return s.Length
    End Function
    ''' <summary>
    ''' Text that does not parse cancels validation and keeps focus. Parsed text is stored in the
    ''' main linear unit.
    ''' </summary>
    Private Sub hNumEdit_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles hNumEdit.Validating
        Dim d As Double = 0.0

        If Double.TryParse(hNumEdit.Text, d) = False Then
            e.Cancel = True
        Else
            m_hHit.h(locAppMeasureUnit.MainLinearUnit) = CDbl(hNumEdit.Text)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the hHIT entries for the current unit. The label shows the centimetre symbol too
    ''' whenever the entries carry a centimetre suffix.
    ''' </summary>
    Protected Overrides Sub RefreshMearsureUnits()
        FillhHitComboBox()

        If locAppMeasureUnit.hHITLinearUnit.Symbol = Linear.cm.Symbol Then
            hHITLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.hHITLinearUnit.Symbol)
        Else
            hHITLabel.TextMeasure = String.Format("[{0} ({1})]", locAppMeasureUnit.hHITLinearUnit.Symbol, Linear.cm.Symbol)
        End If


        ' h and v are converted only when the main unit differs from the one currently shown.
        If CurrentMainLinearUnit.Symbol <> locAppMeasureUnit.MainLinearUnit.Symbol Then
            ControlRefreshLinealUnit(hLabel, hNumEdit, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.h)
            ControlRefreshLinealUnit(vLabel, vNumEdit, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.v)
        End If
    End Sub
    Protected Overrides Sub RefreshTVName()
        hHITLabel.TextNotation = TVName.getName("h")
        hLabel.TextNotation = TVName.getName("d0")
        hLabel.TextIndex = TVName.getIndex("d0")
        vLabel.TextNotation = TVName.getName("v")
        vLabel.TextIndex = TVName.getIndex("v")
    End Sub
    Public Overloads Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IView.ModelPropertyChanged
        Try

            Select Case e.PropertyName
                ' A new model, geometry case or design code reloads the whole view and skips the
                ' per-property refresh below.
                Case "IModel", "Geomentry.GeometryCase", "GeneralStatements.DesignCode"
                    Dim position As HitPosition = ViewController.Model
                    RefreshAllValues(position.Geometry.GetComponent(Of hHitGeometry))
                    If m_IsInit Then
                        RefreshMearsureUnits()
                    End If
                    m_IsInit = False
                    Exit Sub

                ' A change to h recomputes the dead load and then also refreshes the h box through
                ' RefreshValues.
                Case "hHitGeometry.h"
                    SetDeadLoad()
            End Select

            RefreshValues(e)
        Catch ex As Exception
            Dim ds = HIT.Services.ApplicationServices.getSingletonService(Of SellaVia.Services.IDataElementService)

            Dim vc = CType(HIT.Services.ApplicationServices.GetInstance().GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController)
            Dim model As HitPosition = vc.Model
            SellaVia.Log.LogWriter.Write(SellaVia.Log.ELogType.Exception, ex, ds.Root.GetDataXML(CType(model, SellaVia.Data.IDataXMLValues)))
        End Try
    End Sub

    Private Sub RefreshValues(ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Dim names() As String = e.PropertyName.Split("."c)
        If names.Length Then

            ' Only the last segment of the property path counts, so any "….h" or "….v" refreshes
            ' the matching box.
            Select Case names(names.Length - 1)
                Case "h"
                    hNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_hHit.h(locAppMeasureUnit.MainLinearUnit), EVarNameID.h)
                Case "v"
                    vNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_hHit.v(locAppMeasureUnit.MainLinearUnit), EVarNameID.v)
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Detaches from the view controller and the language service, so that neither keeps calling a
    ''' closed form.
    ''' </summary>
    Private Sub frmHhitInput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyClass.FormClosing
        ViewController.Detach(Me)
        If Not (m_LanguageService Is Nothing) Then
            RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub

    Private Sub vNumEdit_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles vNumEdit.Validating
        Dim d As Double = 0.0

        If Double.TryParse(vNumEdit.Text, d) = False Then
            e.Cancel = True
        Else
            m_hHit.v(locAppMeasureUnit.MainLinearUnit) = CDbl(vNumEdit.Text)
        End If
    End Sub

    ''' <summary>
    ''' Runs both field validations with the same event arguments. A cancel set by h stays set even
    ''' when v parses.
    ''' </summary>
    Public Sub Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Implements IAllControlsValidating.Validating
        hNumEdit_Validating(Me, e)
        vNumEdit_Validating(Me, e)
    End Sub

    Private Sub CultureChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Reapplies localized resources to the panel, then reloads the values so that they are
        ' formatted for the new culture.
        m_LanguageService.ApplyResources(New ComponentResourceManager(Me.GetType), hHitPanel, m_LanguageService.Culture, True)
        Dim position As HitPosition = ViewController.Model
        RefreshAllValues(position.Geometry.GetComponent(Of hHitGeometry))
    End Sub

    ''' <summary>
    ''' When the slab load is automatic, gSlab in kN/m² is h in metres times 25. For example, h =
    ''' 0.2 m gives 5 kN/m². Positions without LoadsCase2To3 are left unchanged.
    ''' </summary>
    Private Sub SetDeadLoad()
        Dim position As HitPosition = ViewController.Model
        Dim loads As LoadsCase2To3 = position.Loads.GetComponent(Of LoadsCase2To3)
        If Not loads Is Nothing Then
            If loads.gSlabAuto Then
                Dim geometry As hHitGeometry = CType(position.Geometry.GetComponent(Of hHitGeometry), hHitGeometry)
                loads.gSlab(SellaVia.Measurement.Distributedload.kN_m2) = geometry.h(SellaVia.Measurement.Linear.m) * 25
            End If
        End If
    End Sub


End Class
