' Dialog that edits a result-print option object: Load copies its flags, graphic bits and
' page-numbering settings into the controls, and OK writes them back into the same object. OK also
' stores the chosen country ID in the "Culture"/"Address" setting. If a PrintDocument was assigned
' before OK, the dialog renders it in the preview control and closes with OK once that rendering
' raises EndPrint; otherwise it closes with OK at once.
Imports System.Threading
Imports SellaVia.Setting
Imports HIT.Contract
Imports SellaVia.Contact
Imports System.Drawing.Printing

Partial Public Class ResultsPrintOptions
    ''' <summary>
    ''' Edited in place by OkBtn_Click and handed out unchanged by PrintOptions, so Cancel leaves it
    ''' as it was passed in.
    ''' </summary>
    Private _PrintOption As ResultPrintOption
    Private WithEvents _PrintDocument As PrintDocument = Nothing

#Region " Windows Form Designer generated code "

    Protected Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Sub New(ByVal printOption As ResultPrintOption)
        Me.New()
        _PrintOption = printOption
    End Sub

#End Region

    Public Property PrintDocument As PrintDocument
        Get
            Return _PrintDocument
        End Get
        Set(value As PrintDocument)
            _PrintDocument = value
        End Set
    End Property

    Public ReadOnly Property PrintOptions As IResultPrintOption
        Get
            Return _PrintOption
        End Get
    End Property

    Private Sub ResultsPrintOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InputCheckBox.Checked = _PrintOption.Input
        ResultCheckBox.Checked = _PrintOption.CalculationResults
        LongCalculation.Checked = _PrintOption.LongCalculationResults
        ' A part counts as checked when OR-ing its flag leaves Graphic unchanged, i.e. the bit is
        ' already set. With Graphic = Cuts Or Loads, the Cuts and Loads boxes are checked and
        ' Bearings stays clear. GraphicCheckBox is set first because its CheckedChanged handler
        ' overwrites the four sub-boxes, and the lines below must restore their stored bits
        ' afterwards.
        GraphicCheckBox.Checked = _PrintOption.Graphic = (_PrintOption.Graphic Or GraficParts.Cuts)
        LoadCheckBox.Checked = _PrintOption.Graphic = (_PrintOption.Graphic Or GraficParts.Loads)
        BearingCheckBox.Checked = _PrintOption.Graphic = (_PrintOption.Graphic Or GraficParts.Bearings)
        SystemCheckBox.Checked = _PrintOption.Graphic = (_PrintOption.Graphic Or GraficParts.System)
        CuttingForcesWithCoverlineCheckBox.Checked = _PrintOption.Graphic = (_PrintOption.Graphic Or GraficParts.CuttingForce)
        BuildingPhysicsCheckBox.Checked = _PrintOption.BuildingPhysics
        OptimizedForFaxCheckBox.Checked = _PrintOption.OptimizedForFax
        ColorBlackWhiteCheckBox.Checked = _PrintOption.ColorBlackWhite
        SideNumericUpDown.Minimum = 0
        SideNumericUpDown.Maximum = 1073741824
        SideEnabledCheckBox.Checked = _PrintOption.PrintSideNotation.Enabled
        ChapterTextBox.Text = _PrintOption.PrintSideNotation.SidePreFix
        ' NumericUpDown.Value throws when given a value outside Minimum..Maximum, so the stored
        ' start number is clamped first; for example, -5 becomes 0.
        SideNumericUpDown.Value = Math.Max(0, Math.Min(SideNumericUpDown.Maximum, _PrintOption.PrintSideNotation.SideStartNumber))
        IndexTextBox.Text = _PrintOption.PrintSideNotation.SideSuffix
        ' Only after the value is set is the limit raised, so CInt in OkBtn_Click can never
        ' overflow.
        SideNumericUpDown.Maximum = Integer.MaxValue
        FillLanguageComboBox()
    End Sub

    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        _PrintOption.Input = InputCheckBox.Checked
        _PrintOption.CalculationResults = ResultCheckBox.Checked
        _PrintOption.LongCalculationResults = LongCalculation.Checked
        ' Graphic is rebuilt from zero, so any bits without a checkbox here are dropped on OK.
        _PrintOption.Graphic = 0
        If GraphicCheckBox.Checked Then _PrintOption.Graphic = _PrintOption.Graphic Or GraficParts.Cuts
        If LoadCheckBox.Checked Then _PrintOption.Graphic = _PrintOption.Graphic Or GraficParts.Loads
        If BearingCheckBox.Checked Then _PrintOption.Graphic = _PrintOption.Graphic Or GraficParts.Bearings
        If SystemCheckBox.Checked Then _PrintOption.Graphic = _PrintOption.Graphic Or GraficParts.System
        If CuttingForcesWithCoverlineCheckBox.Checked Then _PrintOption.Graphic = _PrintOption.Graphic Or GraficParts.CuttingForce
        _PrintOption.BuildingPhysics = BuildingPhysicsCheckBox.Checked
        _PrintOption.OptimizedForFax = OptimizedForFaxCheckBox.Checked
        _PrintOption.ColorBlackWhite = ColorBlackWhiteCheckBox.Checked
        _PrintOption.PrintSideNotation.Enabled = SideEnabledCheckBox.Checked
        _PrintOption.PrintSideNotation.SidePreFix = Me.ChapterTextBox.Text
        _PrintOption.PrintSideNotation.SideStartNumber = CInt(SideNumericUpDown.Value)
        _PrintOption.PrintSideNotation.SideSuffix = Me.IndexTextBox.Text
        ' FillLanguageComboBox selects an item whenever the country list has entries; with an
        ' empty list the address stays as it is.
        If LanguageImageComboBox.SelectedItem IsNot Nothing Then
            _PrintOption.Address = CType(LanguageImageComboBox.SelectedItem, ImageComboItem).Tag.ToString
            SellaVia.Setting.SetValue("Culture", "Address", _PrintOption.Address)
        End If
        If Not _PrintDocument Is Nothing Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' InvalidatePreview makes the preview control render the document, and that run raises
            ' EndPrint, which finishes the dialog.
            PrintPreviewControl1.Document = _PrintDocument
            PrintPreviewControl1.Visible = True
            ' Attached by hand rather than through the WithEvents field, and detached in the
            ' handler, so later print runs of the same document do not close this form again.
            AddHandler _PrintDocument.EndPrint, AddressOf _PrintDocument_EndPrint
            PrintPreviewControl1.InvalidatePreview()
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        ' On a form shown with ShowDialog, setting DialogResult alone closes it.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub _PrintDocument_EndPrint(sender As Object, e As PrintEventArgs)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' Detached first so the handler runs once per OK click.
        RemoveHandler _PrintDocument.EndPrint, AddressOf _PrintDocument_EndPrint
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selects the whole entry when the field gains focus, so typing replaces it. For the numeric
    ''' box the length comes from the value's text; a value of 12 selects 2 characters.
    ''' </summary>
    Private Sub TextBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChapterTextBox.Enter, IndexTextBox.Enter, SideNumericUpDown.Enter
        If TypeOf sender Is TextBox Then
            Dim txt As TextBox = CType(sender, TextBox)
            txt.SelectAll()
        Else
            Dim refBox As NumericUpDown = CType(sender, NumericUpDown)
            refBox.Select(0, refBox.Value.ToString.Length)
        End If
    End Sub

    Private Sub SideNumericUpDown_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SideNumericUpDown.KeyPress
        ' Digits pass through with empty cases; everything else is swallowed except backspace
        ' (code 8). A minus sign is therefore blocked, which matches the range of 0 and up.
        Select Case e.KeyChar
            Case "0"c
            Case "1"c
            Case "2"c
            Case "3"c
            Case "4"c
            Case "5"c
            Case "6"c
            Case "7"c
            Case "8"c
            Case "9"c
            Case Else
                If Asc(e.KeyChar) <> 8 Then
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub GraphicCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicCheckBox.CheckedChanged
        LoadCheckBox.Checked = GraphicCheckBox.Checked
        BearingCheckBox.Checked = GraphicCheckBox.Checked
        SystemCheckBox.Checked = GraphicCheckBox.Checked
        CuttingForcesWithCoverlineCheckBox.Checked = GraphicCheckBox.Checked
        LoadCheckBox.Enabled = GraphicCheckBox.Checked
        BearingCheckBox.Enabled = GraphicCheckBox.Checked
        SystemCheckBox.Enabled = GraphicCheckBox.Checked
        CuttingForcesWithCoverlineCheckBox.Enabled = GraphicCheckBox.Checked
    End Sub

#Region "Fill Lanugage Box"
    Private Sub FillLanguageComboBox()
        Dim listOfCountries = DalnonoContact.CountryContacts.Countries
        Dim langCol = New SellaVia.Globalization.LanguageCollector()
        Dim imageList As New ImageList()
        LanguageImageComboBox.ImageList = imageList

        ' The fallback takes the culture name from index 3, so "de-CH" gives "CH". Names shorter
        ' than 3 characters, such as the empty invariant name, give an empty string.
        Dim currentlanguage As String = GetValue(Of String)("Culture", "Address", If(Thread.CurrentThread.CurrentCulture.Name.Length >= 3, Thread.CurrentThread.CurrentCulture.Name.Substring(3), String.Empty))
        Dim itemIndex = -1
        For i As Integer = 0 To listOfCountries.Count - 1
            ' The flag is added at position i, so the item's image index i points to the flag of
            ' the same country.
            imageList.Images.Add(listOfCountries(i).Flag)
            ' CountryID is both the shown text and the Tag that OkBtn_Click saves.
            LanguageImageComboBox.Items.Add(New System.Windows.Forms.ImageComboItem(listOfCountries(i).CountryID, i, listOfCountries(i).CountryID))
            If currentlanguage = listOfCountries(i).CountryID Then
                ' There is no early exit, so if a country ID appears twice, the last match is
                ' selected.
                itemIndex = i
            End If
        Next
        If itemIndex > -1 Then
            LanguageImageComboBox.SelectedIndex = itemIndex
        ElseIf LanguageImageComboBox.Items.Count > 0 Then
            ' With no match, the first country is selected, so OK saves it even if the user never
            ' opens the list.
            LanguageImageComboBox.SelectedIndex = 0
        End If
    End Sub
#End Region

End Class
