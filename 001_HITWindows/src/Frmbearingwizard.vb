' Modal dialog that fills a bearing part list with n evenly spaced bearing parts. The list and the
' total length l0 come from the caller. Display stores the caller's values and then shows the
' form; Load uses them to fill the unit labels, the support type choices and the concrete cover
' choices. On OK, the list is cleared and rebuilt from the entered distances, widths and choices.
' The view controller is disabled during the rebuild and refreshed afterwards.
Imports SellaVia.Common
Imports HIT.Services
Imports SellaVia.Measurement
Imports HIT.Project
Imports HIT.Contract
Imports System.Text.RegularExpressions

Public Class frmBearingWizard

    Private _PartList As BearingPartList
    Private _l0 As Double
    ''' <summary>
    ''' Unit for the lengths entered in the form (l, a, e, b); set in the constructor from the
    ''' measurement service.
    ''' </summary>
    Protected CurrentSlabLinearUnit As MeasurementUnit(Of Linear) = Nothing
    Protected locAppMeasureUnit As IHitMeasurementService
    Protected ViewController As IViewController = CType(ApplicationServices.GetInstance().GetService(GetType(IViewController)), IViewController)
    ''' <summary>
    ''' Preselected support type; Fixed unless Display passes another one.
    ''' </summary>
    Private _supportTypeDefault As SupportType = SupportType.Fixed

    Private Sub frmBearingWizard_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The first four labels show the slab unit, and the last two show the main linear unit,
        ' which is the unit of the concrete cover and the width written to each part.
        mea1Label.Text = String.Format("[{0}]", CurrentSlabLinearUnit.Symbol)
        mea2Label.Text = mea1Label.Text
        mea3Label.Text = mea1Label.Text
        mea4Label.Text = mea1Label.Text
        mea5Label.Text = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
        mea6Label.Text = mea5Label.Text

        Label9.Text &= " bx"

        LNumEdit.Text = _l0.ToString(locAppMeasureUnit.Format(CurrentSlabLinearUnit))


        Dim currentPos As HitPosition = CType(ViewController.Model, HitPosition)
        Dim currentBearing As IBearingData = currentPos.Bearing.GetComponent(Of HitBearingBase)()


        ' Because Or evaluates both sides, the Fixed option is omitted only when the geometry case
        ' is "Case3" and the bearing's XBearingParts is a different list from the one being
        ' edited.
        If currentPos.Geometry.GeometryCase <> "Case3" Or CType(currentBearing, HitBearingBase).XBearingParts Is _PartList Then

            SupportTypeImageCombo.Items.Add(New ImageComboItem("", 0, SupportType.Fixed))

        End If

        SupportTypeImageCombo.Items.Add(New ImageComboItem("", 1, SupportType.Hinged))

        Dim defaultItem as ImageComboItem = Nothing
        
        ' Finds the item whose Tag equals the requested default; if Fixed was requested but not
        ' offered, none matches and index 0 (Hinged) is used.
        For Each tItem as ImageComboItem in SupportTypeImageCombo.Items
            If CInt(tItem.Tag) = _supportTypeDefault Then

                defaultItem = tItem

                Exit For

            End If
        Next

        If defaultItem IsNot Nothing Then

            SupportTypeImageCombo.SelectedItem = defaultItem

        Else

            SupportTypeImageCombo.SelectedIndex = 0

        End If

        cbxHeightOffsetType.Items.Add(New ImageComboItem("-", 0, HeightOffsetType.None))
        cbxHeightOffsetType.Items.Add(New ImageComboItem("OU", 1, HeightOffsetType.OU))
        cbxHeightOffsetType.Items.Add(New ImageComboItem("OD", 2, HeightOffsetType.OD))
        cbxHeightOffsetType.Items.Add(New ImageComboItem("WALL", 3, HeightOffsetType.Wall))
        cbxHeightOffsetType.SelectedIndex = 0


        FillConcreteCoverComboBox()


    End Sub

    ''' <summary>
    ''' Must be used instead of calling ShowDialog directly, because Load reads _l0 and _PartList,
    ''' which are set here before the form loads.
    ''' </summary>
    Public Function Display(l0 As Double, PartList As BearingPartList, Optional SupportTypeDefault As SupportType = SupportType.Fixed) As DialogResult
        _l0 = l0
        _PartList = PartList
        _supportTypeDefault = SupportTypeDefault
        Return Me.ShowDialog()
    End Function

    ''' <summary>
    ''' The measurement service is resolved here so that the units are known before Load runs.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie alle Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        locAppMeasureUnit = CType(ApplicationServices.GetInstance().GetService(GetType(IMeasureUnitService)), IHitMeasurementService)
        CurrentSlabLinearUnit = locAppMeasureUnit.SlabLinearUnit
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the parts from the entered values: all lengths are in the slab unit, and the cover
    ''' and width are in the main unit.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click

        Dim l As Double = LNumEdit.Value
        Dim lSteg As Double
        Dim a As Double = LaNumEdit.Value
        Dim eValue As Double = LeNumEdit.Value
        Dim b As Double = LbNumEdit.Value
        Dim n As Integer

        'Bestimmung des Betondeckung:
        Dim cover As String = String.Empty
        If cbxConcreteCover.SelectedItem IsNot Nothing Then
            cover = cbxConcreteCover.SelectedItem.ToString()
        End If

        Dim dConcreteCover As Double

        ' Entries built for a non-cm main unit carry a "(cm)" suffix, so TryParse fails for them.
        ' The value is then taken from the first number, including its decimal part.
        If Not Double.TryParse(cover, dConcreteCover) Then
            'Es liegt keine Zahl vor: evtl eine Artikelnummer.
            cover = Regex.Match(cover, "(?<unit>\d+(?:" & Regex.Escape(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) & "\d+)?).*?(?<cm>\d+)").Groups("unit").Value
            ' If the text has no number followed by a second number, the group is empty and
            ' Double.Parse throws.
            dConcreteCover = Double.Parse(cover)
        End If


        'Bestimmung der Lagerbreite:
        Dim wAuflager As Double = owNumEdit.Value

        ' In inch mode, the length b is snapped to a multiple of 250 mm when it is within about
        ' 25.4 mm of one. For example, 9.9 in = 251.46 mm has a remainder of 1.46, which rounds
        ' down to 250 mm, about 9.84 in. Likewise, 9.0 in = 228.6 mm has a remainder of 228.6,
        ' which rounds up to 250 mm. Other values are kept unchanged.
        If locAppMeasureUnit.SlabLinearUnit.Name = Linear.Inch.Name Then
            'Inch: Lagerbreite sollte in 250mm-Schritten ausgegeben werden.
            Dim bmm As Double = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(b, Linear.Inch, Linear.mm)
            Dim rest = bmm Mod 250.0
            If rest >= 224.599 Then
                bmm = (Math.Floor(bmm / 250.0) + 1) * 250.0
                b = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(bmm, Linear.mm, Linear.Inch)
                LbNumEdit.Value = locAppMeasureUnit.ValueToStringWithFormat(b, EVarNameID.b)
            ElseIf rest <= 25.401 Then
                bmm = Math.Floor(bmm / 250.0) * 250.0
                b = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(bmm, Linear.mm, Linear.Inch)
                LbNumEdit.Value = locAppMeasureUnit.ValueToStringWithFormat(b, EVarNameID.b)
            End If
        End If

        n = Convert.ToInt32(nNumericUpDown.Value)
        ' Spacing between parts: the remaining length after both edge distances and the n part
        ' lengths, shared over the n-1 gaps. For example, l=500, a=20, e=20, n=3, b=100 gives
        ' (500-40-300)/2 = 80.
        lSteg = (l - (a + eValue) - n * b) / (n - 1)
        If lSteg < 0 Then
            MessageBox.Show(My.Resources.InputResources.TheIndicatedNumberOfSupportAreasIsTooLarge, My.Resources.InputResources.ErrorText, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Leaves the dialog open and the part list untouched so that the input can be
            ' corrected.
            Return
        End If

        ' The shared view is disabled while the list is emptied and refilled, then re-enabled and
        ' refreshed.
        ViewController.Enabled = False
        _PartList.Clear()
        'Lagerpositionen eintragen:
        Dim newPart As BearingPart
        newPart = New BearingPart
        ' The first part starts at the edge distance a; each later part gets the spacing lSteg as
        ' its x0 instead. Every part has length b and the same support, offset type, cover and
        ' width.
        newPart.x0(CurrentSlabLinearUnit) = a
        newPart.l(CurrentSlabLinearUnit) = b

        newPart.Support = CType(CType(SupportTypeImageCombo.SelectedItem, ImageComboItem).Tag, SupportType)
        newPart.HeightOffsetType = CType(CType(cbxHeightOffsetType.SelectedItem, ImageComboItem).Tag, HeightOffsetType)
        newPart.ConcreteCover(locAppMeasureUnit.MainLinearUnit) = dConcreteCover
        newPart.HeightOffsetWidth(locAppMeasureUnit.MainLinearUnit) = wAuflager
        _PartList.Add(newPart)

        ' Adds the remaining n-1 parts, for n parts in total.
        For i As Integer = 1 To n - 1
            newPart = New BearingPart
            newPart.x0(CurrentSlabLinearUnit) = lSteg
            newPart.l(CurrentSlabLinearUnit) = b
            newPart.Support = CType(CType(SupportTypeImageCombo.SelectedItem, ImageComboItem).Tag, SupportType)
            newPart.HeightOffsetType = CType(CType(cbxHeightOffsetType.SelectedItem, ImageComboItem).Tag, HeightOffsetType)
            newPart.ConcreteCover(locAppMeasureUnit.MainLinearUnit) = dConcreteCover
            newPart.HeightOffsetWidth(locAppMeasureUnit.MainLinearUnit) = wAuflager
            _PartList.Add(newPart)
        Next i
        ViewController.Enabled = True
        ViewController.Refresh()
        Me.Close()
    End Sub

    Private Sub FillConcreteCoverComboBox()
        cbxConcreteCover.Items.Clear()
        Dim designCodeOfProject As DesignCode = CType(ApplicationServices.GetInstance().GetService(GetType(IDesignCodeService)), IDesignCodeService).Code

        ' Units are compared by symbol. In cm, each entry is just the formatted cover value, which
        ' the OK handler parses directly.
        If locAppMeasureUnit.MainLinearUnit.Symbol = Linear.cm.Symbol Then
            ' The Main Unit is cm (Centimeter): the combobox items should be the value of cm of the concrete cover..
            For i As Integer = 0 To designCodeOfProject.ConcreteCovers.Count - 1
                cbxConcreteCover.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(designCodeOfProject.ConcreteCovers(i).Value(locAppMeasureUnit.MainLinearUnit), EVarNameID.Concrete_Cover))
            Next
        Else
            ' The Main Unit is Inch: the combobox items should be the combined text of corresponding Inch value and cm value of the concrete cover.
            Dim concreteCoverStrs As New List(Of Tuple(Of String, String))

            For i As Integer = 0 To designCodeOfProject.ConcreteCovers.Count - 1
                Dim strInchCover As String = locAppMeasureUnit.ValueToStringWithFormat(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(designCodeOfProject.ConcreteCovers(i).Value(Linear.cm), Linear.cm, locAppMeasureUnit.MainLinearUnit), EVarNameID.Concrete_Cover)
                Dim strCMCover As String = designCodeOfProject.ConcreteCovers(i).Value(Linear.cm).ToString()

                concreteCoverStrs.Add(New Tuple(Of String, String)(strInchCover, strCMCover))
            Next

            ' Longest inch text, used for padding; with no covers in the design code, Max throws.
            Dim maxLengthOfStrInchCover As Integer = concreteCoverStrs.Max(Function(ByVal t As Tuple(Of String, String)) t.Item1.Length)

            For Each concreteCoverStrItem As Tuple(Of String, String) In concreteCoverStrs
                Dim inchCoverLength = concreteCoverStrItem.Item1.Length
                ' Each inch text gets two leading spaces per character it is shorter than the
                ' longest one, plus two trailing spaces. For example, with a maximum length of 5,
                ' "0.5" becomes four spaces, then "0.5", then two spaces, followed by the cm value
                ' in parentheses.
                Dim padLength As Integer = inchCoverLength + (maxLengthOfStrInchCover - inchCoverLength) * 2
                Dim totalLength As Integer = padLength + 2

                cbxConcreteCover.Items.Add(String.Format("{0} ({1})", concreteCoverStrItem.Item1.PadLeft(padLength).PadRight(totalLength), concreteCoverStrItem.Item2))
            Next
        End If

        Dim defaultIndex As Integer = 0

        For Ci As Integer = 0 To designCodeOfProject.ConcreteCovers.Count - 1

            ' The default cover is found by comparing in mm with a 0.01 tolerance; if nothing
            ' matches, the first entry stays selected.
            If Math.Abs(designCodeOfProject.ConcreteCovers(Ci).Value(Linear.mm) - designCodeOfProject.ConcreteCoverDefault.Value(Linear.mm)) < 0.01 Then

                defaultIndex = Ci

                Exit For

            End If

        Next

        cbxConcreteCover.SelectedIndex = defaultIndex

    End Sub

End Class
