' A print preview pane that rebuilds its page images on a background task when a calculation
' finishes or the selected element changes, but only while the pane titled "VIEW PRINTING" is
' visible; when it is hidden, old images are dropped instead. RefreshPreview gives each run its
' own cancellation token, runs PrintImagesRefresh on a worker thread under the caller's cultures,
' then marshals back to the preview control to show ResultPrintImages and enable the toolbar.
' ClearPreview sets the cancel flag and cancels the current token, so a late continuation only
' signals completion. Toolbar handlers page through the preview, which is zero-based inside the
' control and one-based in the text box, and save zoom choices to settings.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports FentaVan.Extensions
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Log
Imports SellaVia.Windows
Imports SellaVia.WPF.Controlls
Imports SellaVia.WPF.Controlls.Forms
Imports HIT.Contract

Public Class ViewPrinting

    ''' <summary>
    ''' RefreshPreview casts this to Printing to raise the started and done notifications around
    ''' each run.
    ''' </summary>
    Private printingService As IPrinting
    Protected locHitSelection As IHitSelection = Nothing
    Private printPreview As New CustomPrintPreviewControl
    ''' <summary>
    ''' Set by ClearPreview and reset at the start of each refresh; the continuation checks it
    ''' together with its run's token.
    ''' </summary>
    Private cancel As Boolean = False
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Holds the source for the most recent refresh run; ClearPreview cancels, disposes and clears
    ''' it.
    ''' </summary>
    Private myCtSource As CancellationTokenSource
    Private myCToken As CancellationToken
    ''' <summary>
    ''' Initializes a new instance of the <see cref="ViewPrinting"/> class.
    ''' </summary>
    ''' <param name="serviceContainer">The service container.</param>
    Public Sub New(serviceContainer As IServiceProvider)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        _itemActualSize.Text = My.Resources.ActualSize
        _itemFullPage.Text = My.Resources.FullPage
        _itemPageWidth.Text = My.Resources.PageWidth
        _itemTwoPages.Text = My.Resources.TwoPages
        _btnZoom.Text = My.Resources.Zoom

        printPreview.Dock = DockStyle.Fill

        AddHandler printPreview.PageCountChanged, AddressOf _preview_PageCountChanged
        AddHandler printPreview.StartPageChanged, AddressOf _preview_StartPageChanged
        Controls.Add(printPreview)
        printPreview.BringToFront()

        ' The saved mode defaults to FullPage; the saved zoom factor is only applied when the
        ' saved mode is CustomZoom.
        printPreview.ZoomMode = Setting.GetValue(Of ZoomMode)("ViewPrinting", "ZoomMode", ZoomMode.FullPage)

        If printPreview.ZoomMode = ZoomMode.CustomZoom Then

            printPreview.Zoom = Setting.GetValue(Of Double)("ViewPrinting", "Zoom", 1)

        End If

        ' The preview reads its finished pages from this service's ResultPrintImages collection.
        printingService = CType(serviceContainer.GetService(GetType(IPrinting)), IPrinting)

        Dim CalcService = CType(serviceContainer.GetService(GetType(ICalculation)), ICalculation)

        ' Handlers are attached only when the service is registered, so without it the preview is
        ' never refreshed by calculations.
        If CalcService IsNot Nothing Then

            AddHandler CalcService.Cleared, AddressOf Calculation_Cleared

            AddHandler CalcService.Calculated, AddressOf Calculation_IsCalculated

        End If

        locHitSelection = serviceContainer.GetService(Of IHitSelection)

        If locHitSelection IsNot Nothing Then
            AddHandler locHitSelection.ElementChanged, AddressOf HitSelection_ElementChanged

        End If
    End Sub

    Private Sub Calculation_Cleared(sender As Object, e As EventArgs)
        ClearPreview()
    End Sub

    Private Sub Calculation_IsCalculated(sender As Object, e As EventArgs)

        Dim dockService = CType(m_serviceContainer.GetService(GetType(IDockingService)), IDockingService)

        ' Pages are only rebuilt while the pane is visible; otherwise existing images are removed
        ' so pages from an older result are not left on screen.
        If dockService IsNot Nothing AndAlso dockService.IsPaneVisible("VIEW PRINTING") Then

            RefreshPreview()

        Else

            If printPreview.PageImages.Count > 0 Then

                printPreview.PageImages.Clear()

            End If
        End If
    End Sub

    Private Sub HitSelection_ElementChanged(sender As Object, e As ElementChangedEventArg)

        ' Cancels any refresh still running for the previous element before the visibility check
        ' decides whether to start a new one.
        ClearPreview()
        Dim dockService = CType(m_serviceContainer.GetService(GetType(IDockingService)), IDockingService)

        If dockService IsNot Nothing AndAlso dockService.IsPaneVisible("VIEW PRINTING") Then

            RefreshPreview()

        Else

            If printPreview.PageImages.Count > 0 Then

                printPreview.PageImages.Clear()

            End If
        End If
    End Sub

    Private Sub ClearPreview()
        ' Set before the token is cancelled, so a continuation already queued on the UI thread
        ' skips showing its pages.
        cancel = True

        If myCtSource IsNot Nothing Then

            myCtSource.Cancel()

            myCtSource.Dispose()
            myCtSource = Nothing

        End If

        ' Empties the service's results, then resets the page box to 1 and the count label to a
        ' placeholder; the toolbar stays disabled until a refresh completes.
        printingService.ResultPrintImages.Clear()
        printPreview.Refresh()
        _txtStartPage.Text = "1"
        _lblPageCount.Text = String.Format(My.Resources.OfSides, "...")
        _toolStrip.Enabled = False

        printPreview.StopWait()
    End Sub
    Private Sub RefreshPreview()

        Try

            CType(printingService, Printing).fireRefreshPreviewStarted()

            myCtSource = New CancellationTokenSource()

            myCToken = myCtSource.Token
            ' A local copy, so this run's task and continuation keep checking their own token
            ' after a later refresh replaces myCToken and myCtSource.
            Dim runToken As CancellationToken = myCToken

            cancel = False

            printPreview.PageImages.Clear()
            printPreview.Refresh()
            printPreview.StartWait()

            ' Captured here on the calling thread, because the task body runs later on a pool
            ' thread.
            Dim tmpCt As CultureInfo = Thread.CurrentThread.CurrentCulture
            Dim tmpUiCt As CultureInfo = Thread.CurrentThread.CurrentUICulture

            ' The task is created with the token: if it is cancelled before the body starts, the
            ' task ends as cancelled without running it, yet the continuation still runs.
            Dim myPreviewTask = New Task(
                Sub()
                    ' Both cultures are set from the caller's cultures so the pages format
                    ' numbers and load resources as the UI thread does.
                    Thread.CurrentThread.CurrentCulture = tmpCt
                    Thread.CurrentThread.CurrentUICulture = tmpUiCt

                    ' Covers cancellation between Start and execution. PrintImagesRefresh receives
                    ' no token, so once it begins it runs to the end.
                    If runToken.IsCancellationRequested Then

                        runToken.ThrowIfCancellationRequested()

                    End If

                    printingService.PrintImagesRefresh()


                End Sub, myCToken)

            ' With no options, the continuation runs whether the task completed, faulted or was
            ' cancelled. BeginInvoke moves the UI work onto the control's thread.
            myPreviewTask.ContinueWith(
                Sub()

                    printPreview.BeginInvoke(
                        Sub()
                            printPreview.StopWait()

                            ' Example: two element changes in quick succession. ClearPreview
                            ' cancels run A's token. The second RefreshPreview resets cancel to
                            ' False, but A's continuation still sees its own token cancelled and
                            ' returns, so only run B's pages are shown.
                            If cancel Or runToken.IsCancellationRequested Then

                                ' The done notification is raised on every path, so each started
                                ' notification has a matching done.
                                CType(printingService, Printing).fireRefreshPreviewDone()

                                Return

                            End If

                            printPreview.PageImages = printingService.ResultPrintImages
                            _toolStrip.Enabled = True

                            CType(printingService, Printing).fireRefreshPreviewDone()

                        End Sub)

                End Sub)

            myPreviewTask.Start()

        Catch ex As Exception

            ' If setup throws, the wait indicator is stopped and done is raised, so listeners are
            ' not left waiting.
            printPreview.StopWait()
            CType(printingService, Printing).fireRefreshPreviewDone()

        End Try
    End Sub


    Private Sub _btnPrint_Click(sender As Object, e As EventArgs) Handles _btnPrint.Click

        If printingService IsNot Nothing Then

            ' Prints the ViewPort subject through the service; nothing happens when no service was
            ' resolved.
            printingService.Print(EPrintSubject.ViewPort)

        End If

    End Sub

    Private Sub _btnFirst_Click(sender As Object, e As EventArgs) Handles _btnFirst.Click

        printPreview.StartPage = 0

    End Sub

    Private Sub _btnPrev_Click(sender As Object, e As EventArgs) Handles _btnPrev.Click

        printPreview.StartPage -= 1

    End Sub

    Private Sub _btnNext_Click(sender As Object, e As EventArgs) Handles _btnNext.Click

        printPreview.StartPage += 1

    End Sub

    Private Sub _btnLast_Click(sender As Object, e As EventArgs) Handles _btnLast.Click

        ' StartPage is zero-based, so the last page is PageCount - 1.
        printPreview.StartPage = printPreview.PageCount - 1

    End Sub

    Private Sub _txtStartPage_Enter(sender As Object, e As EventArgs) Handles _txtStartPage.Enter

        _txtStartPage.SelectAll()

    End Sub

    Private Sub _txtStartPage_KeyPress(sender As Object, e As KeyPressEventArgs) _
    Handles _txtStartPage.KeyPress

        Select Case e.KeyChar

            ' Enter (character 13) commits the typed page and is marked handled so the text box
            ' does not process it further.
            Case Convert.ToChar(13)
                CommitPageNumber()
                e.Handled = True
                Exit Select

            Case Else
                ' Only printable non-digits are blocked. Control characters such as backspace are
                ' below space, so they pass and editing still works. For example, '7' is accepted
                ' and 'x' is rejected.
                If e.KeyChar > " "c AndAlso Not Char.IsDigit(e.KeyChar) Then
                    'suppress everything but digits
                    e.Handled = True
                End If
                Exit Select

        End Select

    End Sub

    Public Sub CommitPageNumber()

        Dim page As Integer

        ' The box is one-based: typing 3 sets StartPage to 2. Empty or unparsable text leaves the
        ' page unchanged.
        If Integer.TryParse(_txtStartPage.Text, page) Then
            printPreview.StartPage = page - 1
        End If

    End Sub

    Private Sub _txtStartPage_Validating(sender As Object, e As CancelEventArgs) Handles _txtStartPage.Validating
        ' Leaving the box commits the number just as Enter does.
        CommitPageNumber()
    End Sub

    Private Sub _preview_StartPageChanged(sender As Object, e As EventArgs)

        ' Converts the control's zero-based page back to the one-based number shown to the user.
        Dim n As Integer = printPreview.StartPage + 1
        _txtStartPage.Text = n.ToString()

    End Sub

    Private Sub _preview_PageCountChanged(sender As Object, e As EventArgs)

        ' Update paints this control's pending invalid areas and DoEvents processes queued
        ' messages before the label text changes.
        Update()
        Application.DoEvents()
        _lblPageCount.Text = String.Format(My.Resources.OfSides, printPreview.PageCount)

    End Sub


    Private Sub _btnZoom_ButtonClick(sender As Object, e As EventArgs) Handles _btnZoom.ButtonClick

        ' The button toggles between FullPage and PageWidth; any other mode, such as TwoPages,
        ' switches to FullPage. The mode is stored by its name.
        printPreview.ZoomMode = If(printPreview.ZoomMode = ZoomMode.FullPage, ZoomMode.PageWidth, ZoomMode.FullPage)
        Setting.SetValue("ViewPrinting", "ZoomMode", printPreview.ZoomMode.ToString())

    End Sub


    Private Sub _btnZoom_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) _
        Handles _btnZoom.DropDownItemClicked

        If e.ClickedItem Is _itemActualSize Then
            printPreview.ZoomMode = ZoomMode.ActualSize
        ElseIf e.ClickedItem Is _itemFullPage Then
            printPreview.ZoomMode = ZoomMode.FullPage
        ElseIf e.ClickedItem Is _itemPageWidth Then
            printPreview.ZoomMode = ZoomMode.PageWidth
        ElseIf e.ClickedItem Is _itemTwoPages Then
            printPreview.ZoomMode = ZoomMode.TwoPages
        End If

        ' Mode items and percentage items form separate chains, so a single click sets either the
        ' mode or the zoom factor.
        If e.ClickedItem Is _item10 Then
            printPreview.Zoom = 0.1
        ElseIf e.ClickedItem Is _item100 Then
            printPreview.Zoom = 1
        ElseIf e.ClickedItem Is _item150 Then
            printPreview.Zoom = 1.5
        ElseIf e.ClickedItem Is _item200 Then
            printPreview.Zoom = 2
        ElseIf e.ClickedItem Is _item25 Then
            printPreview.Zoom = 0.25
        ElseIf e.ClickedItem Is _item50 Then
            printPreview.Zoom = 0.5
        ElseIf e.ClickedItem Is _item500 Then
            printPreview.Zoom = 5
        ElseIf e.ClickedItem Is _item75 Then
            printPreview.Zoom = 0.75
        End If

        Setting.SetValue("ViewPrinting", "ZoomMode", printPreview.ZoomMode.ToString())
        ' The "0.###" format keeps up to three decimals: 0.75 is stored as "0.75" and 1 is stored
        ' as "1".
        Setting.SetValue("ViewPrinting", "Zoom", printPreview.Zoom.ToString("0.###"))

    End Sub

End Class
