Imports System.Drawing.Printing
Imports HIT.Contract

''' <summary>
''' The print options dialog of the FEM printout (PrintingItem.showOptionDialog): the user picks the
''' tables (loads, moments, shear forces, load cases, combinations, extreme values) and fax or
''' black-and-white output. OK hands back a changed copy in PrintOptions.
''' </summary>
Public Class FemPrintOptions
    Inherits Form

    ''' <summary>
    ''' Works on a clone, so the caller's options stay unchanged until the caller reads PrintOptions
    ''' after OK.
    ''' </summary>
    Private ReadOnly _options As IFemPrintOption
    ''' <summary>
    ''' Holds the boxes in the order AddBox was called. TakeOver reads them by index 0 to 8, so that
    ''' order and those indexes must stay in step.
    ''' </summary>
    Private ReadOnly _boxes As New List(Of CheckBox)

    Public Property PrintDocument As PrintDocument

    ''' <summary>
    ''' After Cancel this still holds the values passed in, because only the OK button runs
    ''' TakeOver.
    ''' </summary>
    Public ReadOnly Property PrintOptions As IFemPrintOption
        Get
            Return _options
        End Get
    End Property

    Public Sub New(options As IFemPrintOption)
        ' The options object must implement ICloneable, or the cast throws.
        _options = CType(CType(options, ICloneable).Clone(), IFemPrintOption)
        Text = "Druckoptionen FEM"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ' A height of 330 leaves room for the nine boxes and the button row at y 290.
        ClientSize = New Size(300, 330)

        AddBox("Linienlasten", _options.LineLoads)
        AddBox("Einzellasten", _options.PointLoads)
        AddBox("Momente", _options.Moments)
        AddBox("Querkräfte", _options.ShearForces)
        AddBox("Lastfälle", _options.LoadCases)
        AddBox("Lastfallkombinationen", _options.LoadCaseCombinations)
        AddBox("Extremwerte", _options.ExtremeValues)
        AddBox("Optimiert für Fax", _options.OptimizedForFax)
        AddBox("Schwarz/Weiß", _options.ColorBlackWhite)

        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(120, 290), .Size = New Size(80, 26)}
        Dim cancel As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel, .Location = New Point(208, 290), .Size = New Size(80, 26)}
        ' Enter also triggers this through AcceptButton. The button's DialogResult then closes the
        ' dialog with OK.
        AddHandler ok.Click, AddressOf TakeOver
        Controls.Add(ok)
        Controls.Add(cancel)
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    Private Sub AddBox(text As String, checked As Boolean)
        ' Each box sits 30 below the previous one, so the ninth box, at count 8, lands at y 252,
        ' above the buttons.
        Dim box As New CheckBox With {.Text = text, .Checked = checked, .AutoSize = True, .Location = New Point(16, 12 + 30 * _boxes.Count)}
        _boxes.Add(box)
        Controls.Add(box)
    End Sub

    Private Sub TakeOver(sender As Object, e As EventArgs)
        _options.LineLoads = _boxes(0).Checked
        _options.PointLoads = _boxes(1).Checked
        _options.Moments = _boxes(2).Checked
        _options.ShearForces = _boxes(3).Checked
        _options.LoadCases = _boxes(4).Checked
        _options.LoadCaseCombinations = _boxes(5).Checked
        _options.ExtremeValues = _boxes(6).Checked
        _options.OptimizedForFax = _boxes(7).Checked
        _options.ColorBlackWhite = _boxes(8).Checked
    End Sub

End Class
