' Shows a Windows Forms page setup dialog prefilled with the printer's margins. If the user
' confirms, the new margins are written back to the printer and stored in settings, and the page
' frame is set up again. In landscape the left and top margins are swapped in both directions.
' Printer margins are multiplied by 10 for the dialog, divided by 2.54 in non-metric regions, and
' divided by 3.9 on the way back.
Imports SellaVia
Imports System.Drawing.Printing

Public Class PageSettings

	Private _Printer As Print_PHYSICAL
	Private _PrintDocument As PrintDocument
	Private _PageFrame As PageFrame

	Public Sub ShowDialog()
		Dim PageSetupDlg As New System.Windows.Forms.PageSetupDialog
		PageSetupDlg.Document = _PrintDocument

		' For example, a printer Left of 20 becomes 200 here. In a non-metric region the step
		' below makes it 200 / 2.54, stored as the integer 79, and on OK 79 / 3.9 gives about
		' 20.3.
		If Not (_PrintDocument.DefaultPageSettings.Landscape) Then
			PageSetupDlg.PageSettings.Margins.Left = _Printer.Margins.Left * 10
			PageSetupDlg.PageSettings.Margins.Right = _Printer.Margins.Right * 10
			PageSetupDlg.PageSettings.Margins.Top = _Printer.Margins.Top * 10
			PageSetupDlg.PageSettings.Margins.Bottom = _Printer.Margins.Bottom * 10
		Else
			PageSetupDlg.PageSettings.Margins.Left = _Printer.Margins.Top * 10
			PageSetupDlg.PageSettings.Margins.Right = _Printer.Margins.Right * 10
			PageSetupDlg.PageSettings.Margins.Top = _Printer.Margins.Left * 10
			PageSetupDlg.PageSettings.Margins.Bottom = _Printer.Margins.Bottom * 10
		End If

		' A neutral culture name makes the RegionInfo constructor throw ArgumentException.
		If Not (New System.Globalization.RegionInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name).IsMetric) Then
			PageSetupDlg.PageSettings.Margins.Left /= 2.54
			PageSetupDlg.PageSettings.Margins.Right /= 2.54
			PageSetupDlg.PageSettings.Margins.Top /= 2.54
			PageSetupDlg.PageSettings.Margins.Bottom /= 2.54
		End If

		If PageSetupDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

			' This undoes the landscape swap: the dialog's Top goes back to the printer's Left and
			' its Left to the printer's Top.
			If PageSetupDlg.PageSettings.Landscape Then
				_Printer.Margins.Left = PageSetupDlg.PageSettings.Margins.Top / 3.9
				_Printer.Margins.Right = PageSetupDlg.PageSettings.Margins.Right / 3.9
				_Printer.Margins.Top = PageSetupDlg.PageSettings.Margins.Left / 3.9
				_Printer.Margins.Bottom = PageSetupDlg.PageSettings.Margins.Bottom / 3.9
			Else
				_Printer.Margins.Left = PageSetupDlg.PageSettings.Margins.Left / 3.9
				_Printer.Margins.Right = PageSetupDlg.PageSettings.Margins.Right / 3.9
				_Printer.Margins.Top = PageSetupDlg.PageSettings.Margins.Top / 3.9
				_Printer.Margins.Bottom = PageSetupDlg.PageSettings.Margins.Bottom / 3.9
			End If

			' Bounds go to the document first, then the values are stored, then the frame is
			' rebuilt from the updated printer. Cancelling skips all of this.
			_Printer.SetMarginBounds(_PrintDocument)
			SetSettings()
			_PageFrame.Init(_Printer)
		End If
	End Sub

	Sub New(printer As Print_PHYSICAL, printDoc As PrintDocument, pageFrame As PageFrame)
		_Printer = printer
		_PrintDocument = printDoc
		_PageFrame = pageFrame
	End Sub

	''' <summary>
	''' The four margins and the paper name are stored as strings under the "Margins" section.
	''' </summary>
	Private Sub SetSettings()
		Setting.SetValue("Margins", "Left", _Printer.Margins.Left.ToString)
		Setting.SetValue("Margins", "Right", _Printer.Margins.Right.ToString)
		Setting.SetValue("Margins", "Top", _Printer.Margins.Top.ToString)
		Setting.SetValue("Margins", "Bottom", _Printer.Margins.Bottom.ToString)
		Setting.SetValue("Margins", "PaperSize", _PrintDocument.DefaultPageSettings.PaperSize.PaperName)
	End Sub
End Class
