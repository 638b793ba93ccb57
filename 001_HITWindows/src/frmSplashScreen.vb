' Startup splash form that draws two resource logos onto its own background image, applies a saved
' culture and offers a flag-decorated language list before the program starts. Load runs first and
' calls CheckVersionLimit, which may dock a registration control, and then FillLanguageComboBox,
' whose selection posts RefreshText through SelectedIndexChanged. RefreshText sets the thread
' culture, loads localized strings and repaints, and Paint draws the header text it stored.
' Registration events (UnLock, Start, OnLanguageChanged) feed back into the same handlers as the
' form's own controls, and Closing detaches them. Callers read Aborted after the form closes to
' learn whether the user started.
Option Strict Off
Option Explicit On

Imports HIT.Contract
Imports SellaVia
Imports SellaVia.SoftReg
Imports SellaVia.SoftRegAuto
Imports SellaVia.Common

Public Class frmSplashScreen
    Private _headerText As String = String.Empty
    ''' <summary>
    ''' Starts True so that every way of closing the form other than StartButton_Click reports it as
    ''' aborted.
    ''' </summary>
    Private _Aborted As Boolean = True
    ''' <summary>
    ''' Stays Nothing unless Load creates it; CheckVersionLimit skips the registration check while
    ''' it is Nothing.
    ''' </summary>
    Private _SoftReg As SellaVia.SoftReg.IHDSoftReg = Nothing
    Private _isLocalEnvironment As Boolean = Environments.GetTypeOfRuntimeEnvironment.Equals("Local") Or ProgramProperties.StartWithoutRemoteProtocol
    ''' <summary>
    ''' Non-Nothing only while the registration control is docked; UnLock clears it, and RefreshText
    ''' and Closing test it before using it.
    ''' </summary>
    Private wSplashRegistration As SellaVia.SoftRegAuto.frmRegistration = Nothing

    Public ReadOnly Property Aborted() As Boolean
        Get
            Return _Aborted
        End Get
    End Property

    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If _isLocalEnvironment AndAlso ProgramProperties.StartWithSoftReg Then
            Me._SoftReg = SRFactory.SoftReg()
        End If

        ' Reduces flicker when Paint draws the header text in four overlapping passes.
        Me.DoubleBuffered = True

        Me.Text = " " & HITGlobal.ProductName()

        'Fügt das Logo in das Bit-Array
        Dim bg As Image = Me.BackgroundImage
        Dim logoBitmap As System.Drawing.Bitmap
        ' The Bitmap copy lets the resource image be disposed at once; logoBitmap is owned here
        ' and disposed in the Finally block.
        Using logoResource As System.Drawing.Image = My.Resources.DALNONO_logo
            logoBitmap = New System.Drawing.Bitmap(logoResource)
        End Using
        ' Drawing into BackgroundImage changes the form's background image itself, so the logos
        ' become part of it; bg must not be Nothing.
        Dim g As Graphics = Graphics.FromImage(bg)
        Try
            Dim _LogoScale As Double = 0.332
            ' Bottom-left placement with a 20 px margin, e.g. a 600x300 logo on a 400 px high
            ' background: width CInt(199.2)=199, height CInt(99.6)=100, top CInt(400-99.6-20)=280.
            Dim destRect As New Rectangle(20, CInt(bg.Height - logoBitmap.Height * _LogoScale - 20), CInt(logoBitmap.Width * _LogoScale), CInt(logoBitmap.Height * _LogoScale))
            g.DrawImage(logoBitmap, destRect, 0, 0, logoBitmap.Width, logoBitmap.Height, GraphicsUnit.Pixel)
            'Zweites Logo zeichnen
            logoBitmap.Dispose()
            ' The first bitmap is disposed before the variable is reassigned, so the Finally block
            ' only has to dispose the second one.
            Using logoResource As System.Drawing.Image = My.Resources.Meldator_logo
                logoBitmap = New System.Drawing.Bitmap(logoResource)
            End Using
            _LogoScale = 0.332
            ' Bottom-right placement with a 20 px right margin and a 32 px bottom margin, so this
            ' logo sits 12 px higher than the first.
            destRect = New Rectangle(CInt(bg.Width - logoBitmap.Width * _LogoScale - 20), CInt(bg.Height - logoBitmap.Height * _LogoScale - 32), CInt(logoBitmap.Width * _LogoScale), CInt(logoBitmap.Height * _LogoScale))

            g.DrawImage(logoBitmap, destRect, 0, 0, logoBitmap.Width, logoBitmap.Height, GraphicsUnit.Pixel)
        Finally
            logoBitmap.Dispose()
            g.Dispose()
        End Try

        'Lädt und setzt die benutzerdefinierte Kultur
        Dim _customCulture As New System.Globalization.CultureInfo(Setting.GetValue(Of String)("Culture", "CurrentCulture", String.Empty))
        ' An empty setting gives the invariant culture, whose Name is empty, so the thread culture
        ' is left unchanged; a stored name that is not a valid culture makes the constructor above
        ' throw.
        If Not _customCulture Is Nothing AndAlso _customCulture.Name.Length > 0 Then
            System.Threading.Thread.CurrentThread.CurrentCulture = _customCulture
            System.Threading.Thread.CurrentThread.CurrentUICulture = _customCulture
        End If

        ' The registration control is created before the combo box is filled, and RefreshText runs
        ' later through BeginInvoke, so the control exists when the first culture is forwarded to
        ' it.
        CheckVersionLimit()
        Call FillLanguageComboBox()

    End Sub

    Private Sub CheckVersionLimit()
        ' Or evaluates both operands; registration is shown when the stored check fails or fewer
        ' than 30 remain (29 shows it, 30 does not).
        If Me._SoftReg IsNot Nothing AndAlso (_SoftReg.CheckFromSettings() = False Or _SoftReg.RemainingTerm < 30) Then
            Me.StartButton.Visible = False
            ' StartButton is hidden, so while registration is docked the user can only start
            ' through its Start event, which is wired to StartButton_Click.
            Me.wSplashRegistration = New SellaVia.SoftRegAuto.frmRegistration(_SoftReg, True, False, True, False, "")
            'Now docks the registration control into RegistrationPanel
            HelpFunction.DockWinInControl(Me.wSplashRegistration, Me.RegistrationPanel)
            AddHandler Me.wSplashRegistration.UnLock, AddressOf Me.wSplashRegistration_UnLock
            wSplashRegistration.Show()
            Me.RegistrationPanel.Visible = True
            AddHandler Me.wSplashRegistration.Start, AddressOf StartButton_Click
            AddHandler wSplashRegistration.OnLanguageChanged, AddressOf wSplashRegistration_OnLanguageChanged
        End If
    End Sub

    ''' <summary>
    ''' Once the registration control reports it is unlocked, the panel is hidden and StartButton
    ''' comes back; clearing the field means RefreshText stops forwarding cultures and Closing skips
    ''' handler removal.
    ''' </summary>
    Private Sub wSplashRegistration_UnLock(sender As Object, e As EventArgs)
        Me.RegistrationPanel.Visible = False
        Me.StartButton.Visible = True
        Me.wSplashRegistration = Nothing
        Me.Invalidate()
    End Sub

    Private Sub SplashScreen_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The text is drawn four times, stepping one pixel up-left each time from dark gray to
        ' white, so the white top layer at (7,24) gets a stepped shadow.
        Using maintitlefont As New Font("Arial", 24, FontStyle.Bold)
            Dim offset As Integer = -3
            Dim p As New Point(10, 27)
            e.Graphics.DrawString(Me._headerText, maintitlefont, Brushes.DarkGray, p)
            e.Graphics.DrawString(Me._headerText, maintitlefont, Brushes.Gray, p.X - 1, p.Y - 1)
            e.Graphics.DrawString(Me._headerText, maintitlefont, Brushes.Black, p.X - 2, p.Y - 2)
            e.Graphics.DrawString(Me._headerText, maintitlefont, Brushes.White, p.X + offset, p.Y + offset)
        End Using
    End Sub

    Private Sub StartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click
        ' The chosen culture is stored under section "Culture", key "CurrentCulture", which Load
        ' and FillLanguageComboBox read on the next start.
        If LanguageImageComboBox.SelectedItem IsNot Nothing Then
            Dim c As System.Globalization.CultureInfo = CType(CType(LanguageImageComboBox.SelectedItem, ImageComboItem).Tag, System.Globalization.CultureInfo)
            If c IsNot Nothing Then
                System.Threading.Thread.CurrentThread.CurrentCulture = c
                System.Threading.Thread.CurrentThread.CurrentUICulture = c

                SellaVia.Setting.SetValue("Culture", "CurrentCulture", c.ToString)
            End If
        End If

        ' Set before Close so the caller sees a real start; this handler also runs from the
        ' registration control's Start event.
        _Aborted = False

        Me.Close()
    End Sub

    Private Sub LanguageImageComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LanguageImageComboBox.SelectedIndexChanged
        ' BeginInvoke defers RefreshText until the selection change has finished and the message
        ' loop reaches it; the form needs a window handle for this.
        BeginInvoke(New Action(Sub()
                                   RefreshText()
                               End Sub))
    End Sub

    Private Sub Logo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logo.Click

        Using infoForm As New frmAbout
            infoForm.ShowDialog()
        End Using
    End Sub

    Private Sub FillLanguageComboBox()
        ' Create image list for countries
        Dim imageList As New ImageList
        ' Only culture names that contain "-" are taken. Each one gets an image, or a blank 16x16
        ' white one, even when UI_Languages filters it out, so countryCount stays equal to its
        ' image index. E.g. de-DE, en-US, fr-FR with only en-US and fr-FR allowed gives images 0
        ' to 2 and items pointing at 1 and 2.
        LanguageImageComboBox.ImageList = imageList

        Dim lc As New SellaVia.Globalization.LanguageCollector
        Dim languageCount As Integer
        Dim cultureInfos() As SellaVia.Globalization.CultureInfoDisplayItem = lc.GetLanguages(SellaVia.Globalization.LanguageCollector.LanguageNameDisplay.ShowNative, languageCount)

        ' First get the current culture name
        Dim currentCultureName As String = Application.CurrentCulture.Name

        Dim cultureFound As Integer = -1

        ' A non-empty saved language takes precedence for preselection. Otherwise the
        ' application's current culture name is matched, and with no match the first item is
        ' selected.
        Dim selectedLanguage As String = Setting.GetValue(Of String)("Culture", "CurrentCulture", String.Empty)

        If cultureInfos.Length > 0 Then
            Dim countryCount As Integer = -1 ' avoid mismatch between image and text if a language is missing
            For item As Integer = 0 To cultureInfos.Length - 1
                If cultureInfos(item).CultureInfo.Name.IndexOf("-") > -1 Then
                    countryCount += 1
                    ' Read flag
                    Dim image As System.Drawing.Image = lc.GetNationalFlag(cultureInfos(item).CultureInfo)

                    ' Add the flag to the image list
                    If Not image Is Nothing Then
                        imageList.Images.Add(image)
                    Else
                        ' If no flag was found, put blank. Otherwise, the
                        ' sequence of flags in the image list will be messed up
                        Dim flag As New Bitmap(16, 16)
                        Using g As Graphics = Graphics.FromImage(flag)
                            g.Clear(Color.White)
                        End Using
                        imageList.Images.Add(flag)
                    End If
                    'Add item to Language ComboBox
                    If Contract.ProgramProperties.UI_Languages.Contains(cultureInfos(item).CultureInfo.Name) Then
                        LanguageImageComboBox.Items.Add(New ImageComboItem(cultureInfos(item).DisplayName, countryCount, cultureInfos(item).CultureInfo))
                        If selectedLanguage.Length > 0 Then
                            If cultureInfos(item).CultureInfo.Name = selectedLanguage Then
                                cultureFound = LanguageImageComboBox.Items.Count - 1
                            End If
                        Else
                            If cultureInfos(item).CultureInfo.Name = currentCultureName Then
                                cultureFound = LanguageImageComboBox.Items.Count - 1
                            End If
                        End If
                    End If
                End If
            Next
        Else ' No language file available -> use current language if flag exists
            ' With no languages at all, the current culture becomes the only item, using image
            ' index 0, and it is preselected.
            Dim image As System.Drawing.Image = lc.GetNationalFlag(Application.CurrentCulture)
            If Not image Is Nothing Then
                imageList.Images.Add(image)
            Else
                ' If no flag was found, put blank. Otherwise, the
                ' sequence of flags in the image list will be messed up
                Dim flag As New Bitmap(16, 16)
                Using g As Graphics = Graphics.FromImage(flag)
                    g.Clear(Color.White)
                End Using
                imageList.Images.Add(flag)
            End If
            LanguageImageComboBox.Items.Add(New ImageComboItem(Application.CurrentCulture.NativeName, 0, Application.CurrentCulture))
            cultureFound = 0
        End If
        If cultureFound > -1 Then
            LanguageImageComboBox.SelectedIndex = cultureFound
        Else
            If LanguageImageComboBox.Items.Count > 0 Then
                LanguageImageComboBox.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub RefreshText()
        If LanguageImageComboBox.SelectedItem IsNot Nothing Then
            ' Header and start button text come from the "HIT.Windows.SplashScreen" resources. The
            ' expiry label instead reads the form's own resources, with RemainingTerm formatted
            ' into the localized string.
            Dim wRM As New System.Resources.ResourceManager("HIT.Windows.SplashScreen", GetType(HIT.Windows.frmSplashScreen).Assembly)
            Dim _culture As System.Globalization.CultureInfo = CType(CType(LanguageImageComboBox.SelectedItem, ImageComboItem).Tag, System.Globalization.CultureInfo)
            If _culture IsNot Nothing Then
                System.Threading.Thread.CurrentThread.CurrentCulture = _culture
                System.Threading.Thread.CurrentThread.CurrentUICulture = _culture

                Me._headerText = wRM.GetString("Text", _culture)
                StartButton.Text = wRM.GetString("StartButton", _culture)
                If lblInfoExpiryDate.Visible Then
                    wRM = New System.Resources.ResourceManager("HIT.Windows.frmSplashScreen", GetType(HIT.Windows.frmSplashScreen).Assembly)
                    ' This reads _SoftReg, which is only assigned in Load when the registration
                    ' check is enabled.
                    Me.lblInfoExpiryDate.Text = String.Format(wRM.GetString("lblInfoExpiryDate.Text", _culture), _SoftReg.RemainingTerm)
                End If
                If Me.wSplashRegistration IsNot Nothing Then
                    Me.wSplashRegistration.RefreshText(_culture)
                End If
                ' A culture name containing "en-US" shows only PictureBoxICC; every other culture
                ' shows PictureBoxEU and PictureBoxCE instead.
                If _culture.Name.Contains("en-US") Then
                    Me.PictureBoxEU.Visible = False
                    Me.PictureBoxCE.Visible = False
                    Me.PictureBoxICC.Visible = True
                Else
                    Me.PictureBoxICC.Visible = False
                    Me.PictureBoxEU.Visible = True
                    Me.PictureBoxCE.Visible = True
                End If
                ' Repaints so that Paint draws the newly loaded _headerText.
                Me.Invalidate()
            End If

        End If
    End Sub

    Private Sub wSplashRegistration_OnLanguageChanged(e As EventArgs_String)
        ' Selects the combo item whose culture name matches exactly, which in turn drives
        ' RefreshText through SelectedIndexChanged. If no item matches, the selection stays as it
        ' is.
        If Not String.IsNullOrEmpty(e.String_Value) Then
            For i As Integer = 0 To Me.LanguageImageComboBox.Items.Count - 1
                If CType(CType(LanguageImageComboBox.Items(i), ImageComboItem).Tag, System.Globalization.CultureInfo).Name = e.String_Value Then
                    Me.LanguageImageComboBox.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub frmSplashScreen_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Detaches the three handlers added in CheckVersionLimit, but only while the registration
        ' control has not yet unlocked.
        If Me.wSplashRegistration IsNot Nothing Then
            RemoveHandler Me.wSplashRegistration.UnLock, AddressOf Me.wSplashRegistration_UnLock
            RemoveHandler Me.wSplashRegistration.Start, AddressOf StartButton_Click
            RemoveHandler Me.wSplashRegistration.OnLanguageChanged, AddressOf wSplashRegistration_OnLanguageChanged
        End If
    End Sub

End Class
