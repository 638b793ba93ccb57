Imports System.Drawing.Printing

''' <summary>
''' A printer set-up for drawings at a physical scale: the print document, page margins in
''' millimetres and the scale 1 : Scale at which vp_Picture.Print(printer, g) draws.
''' </summary>
Public Class Print_PHYSICAL

    ''' <summary>Page margins in millimetres.</summary>
    Public Class PhysicalMargins
        Public Property Left As Single = 20
        Public Property Right As Single = 10
        Public Property Top As Single = 10
        Public Property Bottom As Single = 10
    End Class

    Public Property PrintDocument As New PrintDocument
    Public ReadOnly Property Margins As New PhysicalMargins
    ''' <summary>The n of the scale 1 : n.</summary>
    Public Property Scale As Double = 50

    ''' <summary>Writes Margins (mm) into the document's page settings (hundredths of an inch).</summary>
    Public Sub SetMarginBounds(ByRef document As PrintDocument)
        document.DefaultPageSettings.Margins = New Margins(ToHundredths(Margins.Left), ToHundredths(Margins.Right), ToHundredths(Margins.Top), ToHundredths(Margins.Bottom))
    End Sub

    ''' <summary>Restores the default margins and writes them into the document.</summary>
    Public Sub SetDefaultMarginBounds(ByRef document As PrintDocument)
        Dim d As New PhysicalMargins
        Margins.Left = d.Left
        Margins.Right = d.Right
        Margins.Top = d.Top
        Margins.Bottom = d.Bottom
        SetMarginBounds(document)
    End Sub

    Private Shared Function ToHundredths(mm As Single) As Integer
        Return CInt(System.Math.Round(mm / 25.4 * 100))
    End Function
End Class
