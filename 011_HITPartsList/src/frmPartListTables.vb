' A wizard page that shows the parts list tables and edits the printed page-numbering options.
' Load restores the splitter position, copies the printing service's side-notation settings into
' the input controls and fills the country flag combo. AfterIndexChanged rebinds both grids to
' lists of the shared PartsListy instance, and BeforeIndexChanged clears that instance.
' PartListTables_Finished writes the controls back into the side-notation object captured at load,
' so it changes nothing if load found no printing service.
Option Explicit On
Option Strict On

Imports SellaVia
Imports HIT.Contract
Imports HIT.Services
Imports SellaVia.Contact
Imports SellaVia.Globalization

Public Class frmPartListTables
    Implements IWizard

#Region "Private Property"
    ''' <summary>
    ''' Set in Load from the printing service options; Nothing makes PartListTables_Finished skip
    ''' all writing.
    ''' </summary>
    Private printSideNotation As IPrintSideNotation = Nothing
#End Region

#Region "Public Methodes"

#Region "IWizard"
    Public Sub AfterIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWizard.AfterIndexChanged
        ' Clearing DataSource first makes the grid rebind even if the singleton hands back the
        ' same list object as before.
        Me.PositionDataGridView.DataSource = Nothing
        Me.PositionDataGridView.DataSource = PartsListy.GetInstance.PartsListSinglePositionsList
        Me.SumDataGridView.DataSource = Nothing
        Me.SumDataGridView.DataSource = PartsListy.GetInstance.PartsListSumOfPositionsList
    End Sub

    Public Sub PartListTables_Finished(ByVal sender As Object, ByVal e As System.EventArgs)
        If printSideNotation IsNot Nothing Then
            printSideNotation.Enabled = Me.SideEnabledCheckBox.Checked
            printSideNotation.SidePreFix = Me.ChapterTextBox.Text
            ' The Decimal value is converted to Integer; after load the Maximum is
            ' Integer.MaxValue, so the value fits.
            printSideNotation.SideStartNumber = CType(Me.SideNumericUpDown.Value, Integer)
            printSideNotation.SideSuffix = Me.IndexTextBox.Text

            Dim printing As IPrinting = ApplicationServices.getSingletonService(Of IPrinting)()
            ' The item's Tag holds the CountryID set in FillLanguageComboBox. Saving it under
            ' Culture/Address lets the next FillLanguageComboBox preselect the same country.
            Dim item As System.Windows.Forms.ImageComboItem = CType(Me.LanguageImageComboBox.SelectedItem, System.Windows.Forms.ImageComboItem)
            If item IsNot Nothing Then
                printing.Options.Address = item.Tag.ToString
                Setting.SetValue("Culture", "Address", printing.Options.Address)
            End If
        End If
    End Sub

    Public Sub BeforeIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWizard.BeforeIndexChanged
        ' Empties the shared parts list before the wizard moves on; AfterIndexChanged binds the
        ' grids to its lists again.
        PartsListy.GetInstance.Clear()
    End Sub
#End Region

#End Region

#Region "Private Methodes"

    ''' <summary>
    ''' handles the form closing event
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The instance containing the event data.</param>
    Private Sub frmPartListTables_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Setting.SetValue("PartsListWizard\Tables", "Splitter_H", Me.SplitContainer1.SplitterDistance.ToString)
    End Sub

    ''' <summary>
    ''' handles the form load event
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The instance containing the event data.</param>
    Private Sub frmPartListTables_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When nothing is saved, the designer's current distance is kept as the default.
        Me.SplitContainer1.SplitterDistance = CType(Setting.GetValue("PartsListWizard\Tables", "Splitter_H", Me.SplitContainer1.SplitterDistance), Integer)
        Dim printing As IPrinting = ApplicationServices.getSingletonService(Of IPrinting)()
        If printing IsNot Nothing Then
            Me.printSideNotation = printing.Options.PrintSideNotation
            Me.SideNumericUpDown.Minimum = Decimal.Zero
            Me.SideNumericUpDown.Maximum = CDec(1073741824)
            Me.SideEnabledCheckBox.Checked = Me.printSideNotation.Enabled
            Me.ChapterTextBox.Text = Me.printSideNotation.SidePreFix
            ' The stored start number is clamped into the current range, because NumericUpDown
            ' rejects values outside Minimum and Maximum. For example, -5 becomes 0.
            Me.SideNumericUpDown.Value = System.Math.Max(Decimal.Zero, System.Math.Min(Me.SideNumericUpDown.Maximum, CDec(Me.printSideNotation.SideStartNumber)))
            Me.IndexTextBox.Text = Me.printSideNotation.SideSuffix
            ' Maximum is raised only after the value is set, so the user can type up to
            ' Integer.MaxValue.
            Me.SideNumericUpDown.Maximum = CDec(Integer.MaxValue)
        Else
            Me.printSideNotation = Nothing
        End If
        FillLanguageComboBox()
    End Sub

    ''' <summary>
    ''' Handles the Enter event of the side notation input controls.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub SideNotationInput_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SideNumericUpDown.Enter, ChapterTextBox.Enter, IndexTextBox.Enter
        If TypeOf (sender) Is TextBox Then
            CType(sender, TextBox).SelectAll()
        Else
            Dim nud As NumericUpDown = CType(sender, NumericUpDown)
            ' Selects as many characters as the value has digits, so a value of 12 selects the
            ' first 2 characters.
            nud.Select(0, nud.Value.ToString.Length)
        End If
    End Sub

    ''' <summary>
    ''' Handles the KeyPress event of the SideNumericUpDown control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
    Private Sub SideNumericUpDown_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SideNumericUpDown.KeyPress
        ' Digit keys pass through, since Chr(Keys.D0) through Chr(Keys.D9) are the characters '0'
        ' to '9'. Backspace (code 8) also passes. Any other character, including minus or a
        ' decimal separator, is swallowed by setting Handled.
        Select Case e.KeyChar
            Case Chr(Keys.D0), Chr(Keys.D1), Chr(Keys.D2), Chr(Keys.D3), Chr(Keys.D4), _
                Chr(Keys.D5), Chr(Keys.D6), Chr(Keys.D7), Chr(Keys.D8), Chr(Keys.D9)

            Case Else
                If Asc(e.KeyChar) <> 8 Then
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub FillLanguageComboBox()

        Dim Countries As List(Of IContactData) = DalnonoContact.CountryContacts.Countries
        Dim LI As New LanguageCollector
        Dim IL As New ImageList
        Me.LanguageImageComboBox.ImageList = IL
        ' The default is the culture name after its first three characters, so "de-DE" gives "DE".
        ' Names of three characters or fewer give an empty string.
        Dim savedCulture As String = Setting.GetValue(Of String)("Culture", "Address", If(System.Threading.Thread.CurrentThread.CurrentCulture.Name.Length > 3, System.Threading.Thread.CurrentThread.CurrentCulture.Name.Substring(3), String.Empty))
        Dim savedCultureIndex As Integer = -1
        For i As Integer = 0 To Countries.Count - 1
            ' Images and items are added in the same order, so image index i belongs to item i.
            IL.Images.Add(Countries(i).Flag)
            Me.LanguageImageComboBox.Items.Add(New System.Windows.Forms.ImageComboItem(Countries(i).CountryID, i, Countries(i).CountryID))
            If savedCulture = Countries(i).CountryID Then

                savedCultureIndex = i
            End If
        Next

        ' With no match the first country is chosen. An empty list leaves no selection, so
        ' PartListTables_Finished leaves the address unchanged.
        If savedCultureIndex > -1 Then

            Me.LanguageImageComboBox.SelectedIndex = savedCultureIndex
        Else
            If Me.LanguageImageComboBox.Items.Count > 0 Then
                Me.LanguageImageComboBox.SelectedIndex = 0
            End If
        End If

    End Sub

#End Region
End Class
