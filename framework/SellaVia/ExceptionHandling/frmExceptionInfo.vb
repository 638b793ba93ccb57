Imports System.Drawing
Imports System.Windows.Forms

Namespace ExceptionHandling

    ''' <summary>
    ''' Shows an exception to the user. Options: a check box to restart the program on closing,
    ''' a link that saves the report, and a button that starts the debugger.
    ''' </summary>
    Public Class frmExceptionInfo
        Inherits Form

        ''' <summary>
        ''' The report shown in the text box and written by the save link; it is set once, here in
        ''' the constructor.
        ''' </summary>
        Private ReadOnly m_info As ExceptionInfo
        Private ReadOnly m_heading As New Label With {.Dock = DockStyle.Top, .Height = 40, .Padding = New Padding(8), .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
        Private ReadOnly m_details As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False}
        Private ReadOnly m_buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(4)}
        Private ReadOnly m_ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        ''' <summary>
        ''' Debug, the restart check box and the report link start hidden; the Show... properties
        ''' below only switch their Visible flag.
        ''' </summary>
        Private ReadOnly m_debug As New Button With {.Text = "Debug", .Visible = False}
        Private ReadOnly m_restart As New CheckBox With {.Text = "Restart the program", .AutoSize = True, .Visible = False}
        Private ReadOnly m_report As New LinkLabel With {.Text = "Save error report...", .AutoSize = True, .Visible = False}

        Public Sub New(info As ExceptionInfo)
            m_info = info
            Text = Application.ProductName
            Size = New Size(640, 420)
            StartPosition = FormStartPosition.CenterScreen
            AcceptButton = m_ok
            ' Falls back to empty text when the report has no exception; the unhandled prefix is
            ' added later, in OnShown.
            m_heading.Text = If(info.Exception?.Message, String.Empty)
            m_details.Text = info.ToXml().ToString()
            ' The panel flows right to left, so OK sits at the right edge, followed leftwards by
            ' Debug, the check box and the link.
            m_buttons.Controls.AddRange(New Control() {m_ok, m_debug, m_restart, m_report})
            ' The text box goes first in the collection, so it is docked last and fills only the
            ' space the heading and the button panel leave.
            Controls.AddRange(New Control() {m_details, m_buttons, m_heading})
            AddHandler m_debug.Click, Sub() Diagnostics.Debugger.Launch()
            AddHandler m_report.LinkClicked, AddressOf OnReportClicked
        End Sub

        ''' <summary>True when the exception was not handled by the program; the heading then says so.</summary>
        Public Property UnhandledException As Boolean

        Public Property ShowAppRestartCheckBox As Boolean
            Get
                Return m_restart.Visible
            End Get
            Set(value As Boolean)
                m_restart.Visible = value
            End Set
        End Property

        Public Property ShowReportErrorLabel As Boolean
            Get
                Return m_report.Visible
            End Get
            Set(value As Boolean)
                m_report.Visible = value
            End Set
        End Property

        Public Property ShowDebugButton As Boolean
            Get
                Return m_debug.Visible
            End Get
            Set(value As Boolean)
                m_debug.Visible = value
            End Set
        End Property

        Protected Overrides Sub OnShown(e As EventArgs)
            ' The prefix is applied when the form is shown rather than in the constructor, so
            ' UnhandledException may be set after construction as long as it is set before Show.
            If UnhandledException Then m_heading.Text = "Unhandled exception: " & m_heading.Text
            MyBase.OnShown(e)
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            ' The base call comes first so FormClosed handlers run before the restart;
            ' Application.Restart then shuts this instance down and starts a new one.
            MyBase.OnFormClosed(e)
            ' The user can tick the box only after ShowAppRestartCheckBox has made it visible.
            If m_restart.Checked Then Application.Restart()
        End Sub

        Private Sub OnReportClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            Using dialog As New SaveFileDialog With {.Filter = "XML|*.xml", .FileName = "ExceptionInfo.xml"}
                ' Cancelling the dialog writes nothing; the dialog is disposed by the Using block
                ' either way.
                If dialog.ShowDialog(Me) = DialogResult.OK Then m_info.Save(dialog.FileName)
            End Using
        End Sub

    End Class

End Namespace
