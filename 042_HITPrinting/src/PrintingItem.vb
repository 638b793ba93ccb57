Imports FentaVan.Extensions

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports SellaVia
Imports SellaVia.Services
Imports SellaVia.ViewGraphic
Imports SellaVia.WPF.Controlls.PrintPreviewDialog
Imports HIT.Contract
Imports HIT.Contract.Sc
Imports HIT.Graphic
Imports HIT.Printing.Fem
Imports HIT.Project.Contracts
Imports System.IO
Imports System.Reflection
Imports HIT.Project

Public Class PrintingItem
    Implements IPrintingItem, IMergedPrintingItem
#Region "privat member"

    ''' <summary>
    ''' One document, one printer description and one page frame serve every print, preview and
    ''' image export of this instance.
    ''' </summary>
    Private m_printDocument As New Drawing.Printing.PrintDocument
    Private m_printer As New SellaVia.Print_PHYSICAL
    Private m_pageFrame As New SellaVia.PageFrame

    Private m_pageSettings As PageSettings
    ''' <summary>
    ''' Rebuilt in OnBeginPrint for each job and set back to Nothing in OnEndPrint.
    ''' </summary>
    Private m_printSubject As IPrintingSubject = Nothing  ' Enthält die Drucksubject für paging, (Result, partslist)
    Private printingService As IPrinting

    Private printSideNotation As IPrintSideNotation ' Enthält die Seitenbeschriftung

    Private m_printAction As EPrintSubject
    Private m_position As IPosition
    Private m_printObjectText As String
    Private m_serviceContainer As IServiceProvider
    Private m_printOption As IResultPrintOption
    Private m_femPrintOption As New FemPrintOption

    Private m_CalculationService As ICalculation = Nothing
    Private m_validation As IValidatingController = Nothing

    ''' <summary>
    ''' Factor where 1.0 means 100 %; the settings store it as a percent.
    ''' </summary>
    Private m_PreviewZoom As Double = 1.0

#End Region
#Region "constructor"
    Public Sub New(serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        ' Suche den Drucker
        Dim options = serviceContainer.GetService(Of IOptionsService)
        ' The alternative printer is only taken if a printer with exactly that name is installed;
        ' otherwise the system default printer stays.
        If options IsNot Nothing AndAlso options.AlternativeDefaultPrinter IsNot Nothing AndAlso options.AlternativeDefaultPrinter.Value IsNot Nothing AndAlso options.AlternativeDefaultPrinter.Value.Length > 0 Then
            Try
                For Each def As String In PrinterSettings.InstalledPrinters
                    If def = options.AlternativeDefaultPrinter.Value Then
                        m_printDocument.PrinterSettings.PrinterName = def
                        Exit For
                    End If
                Next
            Finally

            End Try
        End If

        ' Setzt die Margin des Druckers
        m_printer.Margins.Left = CInt(SellaVia.Setting.GetValue("Margins", "Left", 25))
        m_printer.Margins.Right = CInt(SellaVia.Setting.GetValue("Margins", "Right", 10))
        m_printer.Margins.Top = CInt(SellaVia.Setting.GetValue("Margins", "Top", 10))
        m_printer.Margins.Bottom = CInt(SellaVia.Setting.GetValue("Margins", "Bottom", 20))
        ' The setting is a percent, e.g. 150 gives a zoom of 1.5.
        m_PreviewZoom = SellaVia.Setting.GetValue(Of Double)("PrintPreView", "Zoom", 100) / 100

        Dim defaultSize As String = SellaVia.Setting.GetValue(Of String)("Margins", "PaperSize", String.Empty)
        ' The paper size is matched by exact name against the chosen printer's sizes, so this must
        ' run after the printer name is set. Without a match the printer default stays.
        If defaultSize.Length > 0 Then
            Try
                For Each size As Drawing.Printing.PaperSize In m_printDocument.PrinterSettings.PaperSizes
                    If size.PaperName.Equals(defaultSize) Then
                        m_printDocument.DefaultPageSettings.PaperSize = size
                        Exit For
                    End If
                Next
            Finally

            End Try
        End If

        AddHandler m_printDocument.BeginPrint, AddressOf OnBeginPrint

        ' Seiten besticht der ContentPageFrame
        AddHandler m_printDocument.PrintPage, AddressOf OnPrintPage

        ' Abschluss
        AddHandler m_printDocument.EndPrint, AddressOf OnEndPrint

        ' Damit muss man die maximal Grenzen des druckers kennen
        m_printer.SetMarginBounds(m_printDocument)

        ' Die Margins 
        m_pageFrame.Init(m_printer, New Font("Arial", 9))

        ' The resource name is the simple assembly name plus the file name, e.g. "X, Version=..."
        ' gives "X.Meldator logo.png". If no resource has that name, the stream is Nothing and the
        ' Bitmap constructor throws.
        Dim path = GetType(PrintingItem).Assembly.FullName.Split(","c)(0).Trim & ".Meldator logo.png"
        m_pageFrame.LogoBitmap = New Bitmap(GetType(PrintingItem).Assembly.GetManifestResourceStream(path))

        ' PageSettings works on the same printer, document and frame objects as this class.
        m_pageSettings = New PageSettings(m_printer, m_printDocument, m_pageFrame)

        m_printOption = New ResultPrintOption()
    End Sub

#End Region
#Region "public interface"

    ''' <summary>
    ''' Gibt die printOptions für die Ergebnisdrucke wieder falls vorhanden ansonsten Nothing
    ''' </summary>
    ''' <value>ResultPrintOption</value>
    ''' <returns>ResultPrintOption</returns>
    Public Property ResultPrintOptions As IResultPrintOption Implements IPrintingItem.ResultPrintOptions
        Get
            Return m_printOption
        End Get
        Set(value As IResultPrintOption)
            m_printOption = value
        End Set
    End Property

    Private Property PrintAction As EPrintSubject
    Private Property Position As IPosition
    Private Property PrintObjectText As String


    ''' <summary>
    ''' Replaces the page frame with the caller's, while m_pageSettings still holds the frame from
    ''' the constructor. OnBeginPrint creates a new subject for every case except FullPrint, so the
    ''' subject built here only lives until printing starts.
    ''' </summary>
    Public Sub Init(position As IPosition, subject As EPrintSubject, options As IPrintOption, pageFrame As PageFrame) Implements IMergedPrintingItem.Init
        '' Wiederverwendung des pageFrame
        Me.Position = position
        m_pageFrame = pageFrame

        PrintObjectText = String.Empty

        Me.PrintAction = subject
        Select Case Me.PrintAction
            Case EPrintSubject.Results
                ' Results requires the view controller's model to be a HitPosition.
                Me.PrintObjectText = CType(CType(m_serviceContainer.GetService(Of SellaVia.Common.IViewController).Model, HIT.Project.HitPosition),
                                              SellaVia.Data.DataElement).Position
                m_printSubject = New PagePrintingResults(m_printer, m_pageFrame, m_serviceContainer, options)
            Case EPrintSubject.PartsList
                Me.PrintObjectText = My.Resources.PagePrintingPartListRes.PartsList
                m_printSubject = New PagePrintingPartList(m_printer, m_pageFrame, m_serviceContainer)
            Case EPrintSubject.TenderSpecification
                Me.PrintObjectText = My.Resources.TenderSpecificationRes.TenderSpecification
                m_printSubject = New PagePrintingTenderSpecification(m_printer, m_pageFrame, m_serviceContainer)
            Case EPrintSubject.Fem
                Me.PrintObjectText = "FEM Schnittkräfte"
                m_printSubject = New PagePrintingFem(m_printer, m_pageFrame, m_serviceContainer, m_femPrintOption)
            ' FullPrint creates no subject, so m_printSubject must already be set when this case
            ' is used.
            Case EPrintSubject.FullPrint
        End Select

        ' Nimmt immer das Standarglogo
        m_pageFrame.AddInfo = ""
        ' The logo is loaded again because the caller's frame replaced the one set up in the
        ' constructor.
        Dim path = GetType(PrintingItem).Assembly.FullName.Split(","c)(0).Trim & ".Meldator logo.png"
        m_pageFrame.LogoBitmap = New Bitmap(GetType(PrintingItem).Assembly.GetManifestResourceStream(path))

        m_pageFrame.ColorBlackWhite = m_printSubject.ColorBlackWhite
    End Sub

    ''' <summary>
    ''' Drucken der aktuell ausgewählten Seite
    ''' </summary>
    Public Sub Print(sender As Object, e As PrintPageEventArgs) Implements IMergedPrintingItem.Print
        ' Novus: 18935: Die Druckerrange ermittelt aktuelle Seite 
        '         die the Individually printable Pages überschreibt,
        '         Bei Bereitch wird die Aktuelle Seite genutzt
        Dim printPage = 0
        ' Only AllPages and SomePages follow the running page counter; any other range draws page
        ' 0.
        Select Case e.PageSettings.PrinterSettings.PrintRange
            Case PrintRange.AllPages, PrintRange.SomePages
                printPage = m_pageFrame.Page
            Case Else

        End Select
        m_printSubject.Draw(e.Graphics, printPage)

        ' The page count is taken from the subject after each drawn page.
        m_printDocument.PrinterSettings.MaximumPage = m_printSubject.PageCount

        ' Novus: 18880
        ' Drucken ja oder nein
        Select Case e.PageSettings.PrinterSettings.PrintRange
            Case PrintRange.SomePages
                ' SomePages stops once ToPage is drawn, e.g. FromPage 2 and ToPage 4 print pages
                ' 2, 3 and 4.
                e.HasMorePages = printPage < e.PageSettings.PrinterSettings.ToPage
            Case PrintRange.AllPages
                ' With 3 pages, pages 1 and 2 ask for more and page 3 ends the job. Other ranges
                ' print one page.
                e.HasMorePages = m_pageFrame.Page < m_printSubject.PageCount
            Case Else
                ' eine Seite
        End Select

        ' aktualisieren der aktuellen Seite
        m_pageFrame.Page += 1
    End Sub

    ''' <summary>
    ''' Preview
    ''' </summary>
    ''' <param name="subject"></param>
    ''' <param name="position"></param>
    ''' <param name="serviceContainer"></param>
    Public Sub Preview(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider) Implements IPrintingItem.Preview
        ' Both services must be set before printing starts, because OnBeginPrint reads them for
        ' the Results watermark.
        m_CalculationService = serviceContainer.GetService(Of ICalculation)()
        m_validation = serviceContainer.GetService(Of IValidatingController)()

        Dim takeMeasure As Boolean = False
        ' Die Preview der Ergebnisse  ist die letzte Möglichkeit die Ergebnisoptionen anzupassen
        Me.PrintAction = subject
        Select Case Me.PrintAction
            Case EPrintSubject.Results
                ' Only Results shows an options dialog, and cancelling it skips the preview.
                ' FullPrint never opens a preview.
                takeMeasure = showOptionDialog(m_printOption, Nothing, True)
            Case EPrintSubject.PartsList
                takeMeasure = True
            Case EPrintSubject.TenderSpecification
                takeMeasure = True
            Case EPrintSubject.Fem
                takeMeasure = True
            Case EPrintSubject.FullPrint
        End Select

        Me.Position = position

        If takeMeasure Then
            ' Numbering restarts at 1 for every preview.
            m_pageFrame.Page = 1
            m_pageFrame.Data_Project = DirectCast(serviceContainer.GetService(Of IDataElementService).Root.Project, SellaVia.IStructureProject)
            Dim frm As WPFPrintPreviewDialog = New WPFPrintPreviewDialog()
            frm.Document = m_printDocument
            frm.Zoom = m_PreviewZoom
            frm.ShowDialog()
            ' The zoom is written back, as a percent, only when it changed by more than 0.001.
            If System.Math.Abs(m_PreviewZoom - frm.Zoom) > 0.001 Then
                m_PreviewZoom = frm.Zoom
                setting.SetValue("PrintPreView", "Zoom", (m_PreviewZoom * 100.0).ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drucken der Aktuellen Seite mit dem aktuell eingestellten Drucker
    ''' </summary>
    Public Sub Print(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider) Implements IPrintingItem.Print


        m_CalculationService = serviceContainer.GetService(Of ICalculation)()
        m_validation = serviceContainer.GetService(Of IValidatingController)()
        ' Die Preview der Ergebnisse  ist die letzte Möglichkeit die Ergebnisoptionen anzupassen
        Me.PrintAction = subject
        Me.Position = position
        ' The result options dialog is shown for every subject; cancelling it ends here without
        ' printing.
        If showOptionDialog(m_printOption, m_printDocument, False) Then
            Dim dlg As New PrintDialog
            dlg.Document = m_printDocument

            m_pageFrame.Page = 1
            m_pageFrame.Data_Project = DirectCast(serviceContainer.GetService(Of IDataElementService).Root.Project, SellaVia.IStructureProject)

            ' dlg.PrinterSettings is the document's own settings, so MaximumPage is the page count
            ' left by the last print or preview of this document.
            dlg.PrinterSettings.MinimumPage = 1
            dlg.PrinterSettings.FromPage = dlg.PrinterSettings.MinimumPage
            dlg.PrinterSettings.ToPage = dlg.PrinterSettings.MaximumPage

            ' A page range can only be chosen when more than one page is known.
            If dlg.PrinterSettings.MaximumPage > dlg.PrinterSettings.MinimumPage Then
                dlg.AllowSomePages = True
            End If

            If dlg.ShowDialog = DialogResult.OK Then
                If dlg.AllowSomePages Then
                    ' Printing starts at the chosen first page; OnBeginPrint repeats this for
                    ' SomePages.
                    m_pageFrame.Page = dlg.PrinterSettings.FromPage
                End If
                Try

                    m_printDocument.Print()

                Catch ex As Exception

                    ' Print errors are shown to the user and not passed on.
                    MessageBox.Show(ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Try
                ' Resets the range so the next dialog offers all pages again.
                dlg.PrinterSettings.PrintRange = PrintRange.AllPages
                dlg.PrinterSettings.FromPage = dlg.PrinterSettings.MinimumPage
                dlg.PrinterSettings.ToPage = dlg.PrinterSettings.MaximumPage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dialog für die Einstellung der Seite
    ''' </summary>
    Public Sub ShowPageSettingDialog() Implements IPrintingItem.ShowPageSettingDialog
        m_pageSettings.ShowDialog()
    End Sub

    Public Function PrintEMF(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider) As System.Collections.Generic.IList(Of System.Drawing.Image) Implements IPrintingItem.PrintEMF
        m_CalculationService = serviceContainer.GetService(Of ICalculation)
        m_validation = serviceContainer.GetService(Of IValidatingController)()

        Dim aecService = serviceContainer.GetService(Of ImbAECService)()


        ' imb ist das printservice
        Me.Position = position
        PrintObjectText = String.Empty
        Me.PrintAction = subject
        m_pageFrame.Data_Project = DirectCast(serviceContainer.GetService(Of IDataElementService).Root.Project, SellaVia.IStructureProject)
        ' OnBeginPrint clears and sets PrintObjectText again, so this value only holds until
        ' printing starts.
        PrintObjectText = DirectCast(position, HIT.Project.HitPosition).Name


        ' In both MBFX modes all result sections are forced on and the margins are fixed. These
        ' margins replace the values from the settings for the rest of this instance's life.
        If (ProgramProperties.ProgramMode = EProgramMode.MBFX_NORMAL) Or ProgramProperties.ProgramMode = EProgramMode.MBFX_UPDATE Then
            ' printoption anpassen
            Me.m_printOption.CalculationResults = True
            Me.m_printOption.Graphic = GraficParts.All
            Me.m_printOption.Input = True

            m_printer.Margins.Left = 25
            m_printer.Margins.Right = 5
            m_printer.Margins.Top = 5
            m_printer.Margins.Bottom = 5

            Try
                For Each def As String In PrinterSettings.InstalledPrinters
                    ' Picks the first installed printer whose name contains "mb-", "Mbfx" and the
                    ' AEC service version; without a match the current printer stays.
                    If def.Contains("mb-") AndAlso def.Contains("Mbfx") AndAlso def.Contains(aecService.Version) Then
                        m_printDocument.PrinterSettings.PrinterName = def
                        Exit For
                    End If
                Next
            Finally
            End Try
        End If

        ' Margin bounds are taken after the printer may have changed above.
        m_printer.SetDefaultMarginBounds(m_printDocument)
        ' Die Margins 
        m_pageFrame.Init(m_printer)
        m_pageFrame.Page = 1

        ' Runs a full print into memory, so the watermark and options apply as they would on
        ' paper.
        Return GetPrintImages()
    End Function

#End Region
#Region "private event handling"

    ''' <summary>
    ''' Der Header wird als Erstes auf die Seite gedruckt
    ''' </summary>

    Private Sub OnBeginPrint(sender As System.Object, e As System.Drawing.Printing.PrintEventArgs)
        ' Initialisiert print (Reset on error)
        Me.PrintObjectText = String.Empty
        ' Reset for every job so that a failed result does not mark other subjects.
        m_pageFrame.WaterMarkVisible = False

        ' Setzt den ObjektText für die Headerinformation


        Select Case Me.PrintAction
            Case EPrintSubject.Results
                Me.PrintObjectText = DirectCast(Me.Position, HIT.Project.HitPosition).Name
                m_printSubject = New PagePrintingResults(m_printer, m_pageFrame, m_serviceContainer, m_printOption)

                ' '' if calculation is not ok or validation has errors
                Me.m_pageFrame.WaterMarkText = My.Resources.Resources.NotSuccessful
                ' The watermark shows when the calculation status is not OK or validation reports
                ' an error.
                Me.m_pageFrame.WaterMarkVisible = Not m_CalculationService.Status.OK OrElse GetIsValidationError()
            Case EPrintSubject.PartsList
                Me.PrintObjectText = My.Resources.PagePrintingPartListRes.PartsList
                m_printSubject = New PagePrintingPartList(m_printer, m_pageFrame, m_serviceContainer)
            Case EPrintSubject.TenderSpecification
                Me.PrintObjectText = My.Resources.TenderSpecificationRes.TenderSpecification

                m_printSubject = New PagePrintingTenderSpecification(m_printer, m_pageFrame, m_serviceContainer)
            Case EPrintSubject.Fem
                Me.PrintObjectText = "FEM Schnittkräfte"
                m_printSubject = New PagePrintingFem(m_printer, m_pageFrame, m_serviceContainer, m_femPrintOption)
            Case EPrintSubject.FullPrint
        End Select

        m_pageFrame.AddInfo = ""

        m_pageFrame.ColorBlackWhite = m_printSubject.ColorBlackWhite

        ' Name des Dokuments 
        m_printDocument.DocumentName = "HIT (DALNONO)"

        '  Seiten 2013: Fehler (Leia 7534)
        ' Beim Drucken immer mit der ersten Seite beginnen 
        m_printDocument.PrinterSettings.MaximumPage = 1

        ' For SomePages the counter starts at FromPage, and at least at 1. MaximumPage was just
        ' set to 1 and grows as pages are drawn. The side notation always comes from the result
        ' options, also for parts lists and FEM.
        If m_printDocument.PrinterSettings.PrintRange = PrintRange.SomePages Then
            m_pageFrame.Page = System.Math.Max(1, m_printDocument.PrinterSettings.FromPage)
        End If

        ' Liefert die Seitenbezeichnung
        printSideNotation = Me.m_printOption.PrintSideNotation

        ' Adresse einfügen 
        Me.SetAddressText()
    End Sub

    ''' <summary>
    ''' Drucken der einzelnen Seiten
    ''' </summary>
    Private Sub OnPrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)


        ' Novus: 18935: Die Druckerrange ermittelt aktuelle Seite 
        '         die the Indivdually printable Pages überschreibt,
        '         Bei Bereitch wird die Aktuelle Seite genutzt
        Dim printPage = 0
        Select Case e.PageSettings.PrinterSettings.PrintRange
            Case PrintRange.AllPages, PrintRange.SomePages
                printPage = m_pageFrame.Page
            Case Else

        End Select

        ' The page label number is SideStartNumber + printPage - 1, e.g. start 5 on page 3 with
        ' prefix "S. " gives "S. 7"; page 0 gives start - 1. The frame is drawn first, then the
        ' content, then the watermark on top.
        If Me.printSideNotation.Enabled Then
            m_pageFrame.Draw(e.Graphics, $"{Me.printSideNotation.SidePreFix}{Me.printSideNotation.SideStartNumber + printPage - 1}{Me.printSideNotation.SideSuffix}", Me.PrintObjectText)
        Else
            m_pageFrame.Draw(e.Graphics, String.Empty, Me.PrintObjectText)
        End If

        ' Outputservice einfügen 
        m_printSubject.Draw(e.Graphics, printPage)

        ' Die Demowasserzeichen 
        m_pageFrame.OutTextWatermark(e.Graphics)

        ' Set before the AllPages check below, which compares against it.
        m_printDocument.PrinterSettings.MaximumPage = m_printSubject.PageCount

        ' Novus: 18880
        ' Drucken ja oder nein
        Select Case e.PageSettings.PrinterSettings.PrintRange
            Case PrintRange.SomePages
                e.HasMorePages = printPage < e.PageSettings.PrinterSettings.ToPage
            Case PrintRange.AllPages
                e.HasMorePages = m_pageFrame.Page < e.PageSettings.PrinterSettings.MaximumPage
            Case Else
                ' eine Seite 
        End Select

        ' aktualisieren der aktuellen Seite 
        m_pageFrame.Page += 1
    End Sub


    ''' <summary>
    ''' Final 
    ''' </summary>

    Private Sub OnEndPrint(sender As System.Object, e As System.Drawing.Printing.PrintEventArgs)
        ' The next job starts at page 1 and builds a new subject in OnBeginPrint.
        m_pageFrame.Page = 1
        ' enfernen des Drucksubjekts
        m_printSubject = Nothing
    End Sub

#End Region
#Region "private member"

    ''' <summary>
    ''' öffnet den Druckoptionen Dialog und bestimmt die Options für den Druck aller Seiten
    ''' </summary>
    ''' <param name="options">Anzupassende Druckoption</param>
    ''' <param name="printDocument"></param>
    ''' <param name="isPreview"></param>
    ''' <returns>False Abbruch des Drucks</returns>
    Private Function showOptionDialog(ByRef options As IResultPrintOption, printDocument As Drawing.Printing.PrintDocument, ByVal isPreview As Boolean) As Boolean
        Dim result As Boolean = False
        ' Because options is ByRef, the caller's options are replaced by the dialog's, also when
        ' the dialog is cancelled.
        Using dlg As New ResultsPrintOptions(options)
            dlg.PrintDocument = printDocument

            result = dlg.ShowDialog() = DialogResult.OK
            options = dlg.PrintOptions

        End Using

        Return result
    End Function

    ''' <summary>
    ''' öffnet den Druckoptionen Dialog und bestimmt die Options für den Druck aller Seiten
    ''' </summary>
    ''' <param name="options">Anzupassendes Druckdokument</param>
    ''' <returns>False Abbruch des Drucks</returns>
    Private Function showOptionDialog(ByRef options As IFemPrintOption, printDocument As Drawing.Printing.PrintDocument, ByVal isPreview As Boolean) As Boolean
        Dim result As Boolean = False
        Using dlg As New FemPrintOptions(options)
            dlg.PrintDocument = printDocument

            result = dlg.ShowDialog() = DialogResult.OK
            options = dlg.PrintOptions

        End Using

        Return result
    End Function

    ''' <summary>
    ''' Einträgen der Adresse
    ''' </summary>
    Private Sub SetAddressText()
        Dim allAddresses = SellaVia.Contact.DalnonoContact.CountryContacts.Countries

        ' Address holds a country ID. Without a match the "DE" address is used, and without that
        ' the text is empty.
        Dim haAddress As SellaVia.Contact.IContactData = (From query In allAddresses Where query.CountryID = m_printOption.Address).FirstOrDefault
        If haAddress Is Nothing Then
            ' Ermittelt die Adresse aus deutschland für Haft
            haAddress = (From query In allAddresses Where query.CountryID = "DE").FirstOrDefault
            ' wenn nichts gefunden, empty 
            m_pageFrame.TextDALNONO_LANLADEX = If(haAddress IsNot Nothing, haAddress.Address, String.Empty).ToString
        Else
            ' und bestimmt die DALNONO Adresse
            m_pageFrame.TextDALNONO_LANLADEX = haAddress.Address
        End If

    End Sub

    ''' <summary>
    ''' Liefert, ob die Validierung fehlerhaft ist
    ''' </summary>
    ''' <returns></returns>
    Private Function GetIsValidationError() As Boolean
        ' Requires a validation controller, which Preview, Print or PrintEMF sets.
        Return m_validation.Status = Status.[Error]
    End Function

#End Region

    ''' <summary>
    ''' Liefert alle Seiten als Imagelist zurück
    ''' </summary>
    Public Function GetPrintImages() As System.Collections.Generic.IList(Of System.Drawing.Image)
        Dim imageList As New List(Of System.Drawing.Image)
        Dim result As System.Drawing.Image

        'Set the document's print controller to PreviewPrintController to capture 
        'the Result content. 
        Dim origController As Drawing.Printing.PrintController
        ' The preview controller renders pages into memory instead of sending them to the printer;
        ' the original controller is put back afterwards.
        origController = m_printDocument.PrintController
        Dim printController As New Drawing.Printing.PreviewPrintController()
        m_printDocument.PrintController = printController

        'Print the Result via the document's Print method.
        m_printDocument.Print()

        'Loop through the Result's previewPageInfo array and collect the Image
        'of each PageInfo object. Each PageInfo object's Image property provides 
        'a snapshot of a single page of the Result.
        Dim previewPageInfo() As Drawing.Printing.PreviewPageInfo = printController.GetPreviewPageInfo()

        ' One image per printed page, in page order. The images are not disposed here.
        For f As Integer = 0 To previewPageInfo.GetUpperBound(0)
            result = previewPageInfo(f).Image
            imageList.Add(result)
        Next

        'Set the document's PrintController back to its original state.
        m_printDocument.PrintController = origController

        Return imageList
    End Function
End Class
