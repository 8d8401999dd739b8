' Options dialog that loads application settings into its controls, checks and saves them on OK,
' and changes the two stored passwords. A side menu of buttons in tlpMenu picks which page of
' tbcPanels is shown, and buttons and pages are paired by name: "btnX" goes with "tabX". OnLoad
' must build mValidator before LoadAppSettings, because the endpoint and printer address controls
' are registered with it there. OK validates, saves, then restarts the main form's read timer with
' the new interval. Password changes are written to the configuration at once, so Cancel does not
' undo them.
Imports RenleTro
Imports RenleTro.Logger


Public Class frmOptions

    ''' <summary>
    ''' Page now shown; SetCurrentTab compares against it to skip reselecting the same page, and
    ''' OnLoad resets it so the first selection always applies.
    ''' </summary>
    Private mCurrentTab As TabPage = Nothing
    Private mViewOnly As Boolean = False
    Private mValidator As Windows.Forms.FormValidator
    ''' <summary>
    ''' Used by btnOK_Click to restart the main form's read timer after a save.
    ''' </summary>
    Public mfrmMain As frmMain


    ''' <summary>
    ''' ViewOnly is only stored here; OnLoad applies it by disabling every tab page.
    ''' </summary>
    Public Sub New(frmMain1 As frmMain, ViewOnly As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        mViewOnly = ViewOnly
        mfrmMain = frmMain1
    End Sub


    Protected Overrides Sub OnLoad(e As EventArgs)

        MyBase.OnLoad(e)

        ' The label's Tag holds a format string with a {0} slot for the assembly version, so Tag
        ' must be set in the designer or ToString fails.
        lblVersion.Text = String.Format(lblVersion.Tag.ToString, My.Application.Info.Version.ToString)

        ' Disable modifying options if user opted to PrintLast Label as the TagStructure becomes invalidated
        '   if user changes options (i.e. the counter value changes)
        For Each tabp As TabPage In tbcPanels.TabPages
            tabp.Enabled = Not mViewOnly
        Next

        mCurrentTab = Nothing

        ' This call already selects the General page via SetCurrentTab, so the next call finds
        ' mCurrentTab equal and does nothing.
        GUISetSelectedOperationButton(btnGeneral)
        SetCurrentTab(btnGeneral)

        ' Set before LoadAppSettings, since NumericUpDown.Value throws if given a value outside
        ' Minimum to Maximum; the stored read time must be at least 10.
        nudReadTime.Minimum = 10

        mValidator = New Windows.Forms.FormValidator
        ' When the validator moves focus to a bad control, the handler switches to the page
        ' holding it.
        AddHandler mValidator.MovingFocusToControl, AddressOf mValidator_MovingFocusToControl

        LoadAppSettings()

    End Sub

    ''' <summary>
    ''' Hashes the typed current password with HMAC-SHA256 and compares the Base64 text to
    ''' InstalledResourceCode. The new value is stored only if both new entries match exactly. The
    ''' fields are cleared only on success, so a mismatch leaves them for correction.
    ''' </summary>
    Private Sub btnSetNewPassword_Click(sender As Object, e As EventArgs) Handles btnSetNewPassword.Click
        Dim encPassword As String = Utility.Security.EncryptStringHMACSHA256AsBase64(txtCurrentPassword.Text, "YOUR_HMAC_KEY")
        If CheckPasswordEntryOptions(encPassword) Then
            If txtNewPassword1.Text = txtNewPassword2.Text Then
                App.Configuration.InstalledResourceCode = Utility.Security.EncryptStringHMACSHA256AsBase64(txtNewPassword1.Text, "YOUR_HMAC_KEY")
                App.Configuration.Write()

                txtCurrentPassword.Text = Nothing
                txtNewPassword1.Text = Nothing
                txtNewPassword2.Text = Nothing
            Else
                MessageBox.Show("Passwords DO NOT Match!", "Security", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            MessageBox.Show("Invalid Password!", "Security", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as btnSetNewPassword_Click, but for the second stored code,
    ''' InstalledResourceCode2, checked by CheckPasswordEntryReprint.
    ''' </summary>
    Private Sub btnSetNewPassword2_Click(sender As Object, e As EventArgs) Handles btnSetNewPassword2.Click
        Dim encPassword As String = Utility.Security.EncryptStringHMACSHA256AsBase64(txtPasswordCurrent2.Text, "YOUR_HMAC_KEY")
        If CheckPasswordEntryReprint(encPassword) Then
            If txtPasswordNew2.Text = txtPassword2New2.Text Then
                App.Configuration.InstalledResourceCode2 = Utility.Security.EncryptStringHMACSHA256AsBase64(txtPasswordNew2.Text, "YOUR_HMAC_KEY")
                App.Configuration.Write()

                txtPasswordCurrent2.Text = Nothing
                txtPasswordNew2.Text = Nothing
                txtPassword2New2.Text = Nothing
            Else
                MessageBox.Show("Passwords DO NOT Match!", "Security", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            MessageBox.Show("Invalid Password!", "Security", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Plain string equality of the two Base64 hashes. Any exception while reading the
    ''' configuration is logged and yields False, the same as a wrong password.
    ''' </summary>
    Protected Function CheckPasswordEntryReprint(EncryptedPassword As String, Optional ByRef Cancelled As Boolean = False) As Boolean

        Dim bRetVal As Boolean = False

        Try

            Dim cfgPassword As String = App.Configuration.InstalledResourceCode2
            If EncryptedPassword = cfgPassword Then
                bRetVal = True
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in {0}.CheckPasswordEntryReprint:  Error={01}", Me.Text, ex.Message & vbCrLf & ex.ToString)

        End Try

        Return bRetVal

    End Function


    ''' <summary>
    ''' Same check as CheckPasswordEntryReprint against InstalledResourceCode.
    ''' </summary>
    Protected Function CheckPasswordEntryOptions(EncryptedPassword As String, Optional ByRef Cancelled As Boolean = False) As Boolean

        Dim bRetVal As Boolean = False

        Try

            Dim cfgPassword As String = App.Configuration.InstalledResourceCode
            If EncryptedPassword = cfgPassword Then
                bRetVal = True
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in {0}.CheckPasswordEntryOptions:  Error={01}", Me.Text, ex.Message & vbCrLf & ex.ToString)

        End Try

        Return bRetVal

    End Function


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If ValidateSettings() Then
            SaveAppSettings()
            '_________________________________________________________________________________
            'Adds the time between reads to the read timer.
            mfrmMain.disableReadTimer()
            ' Seconds are turned into milliseconds for the timer; for example a read time of 15
            ' gives 15000.
            mfrmMain.setReadTimerInterval(App.Configuration.TimeBetweenReads_Seconds * 1000)
            mfrmMain.enableReadTimer()
            '_________________________________________________________________________________
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' If the control sits in a nested container rather than directly on a TabPage, TryCast yields
    ''' Nothing and no page switch happens.
    ''' </summary>
    Public Sub mValidator_MovingFocusToControl(Ctrl As Control)
        SetCurrentTab(TryCast(Ctrl.Parent, TabPage), Nothing)
    End Sub

    Private Sub LoadAppSettings()

        nudMsgTimeOut.Value = App.Configuration.MessageTimeOut_Seconds

        ' These two controls are passed to the validator with their stored values instead of being
        ' assigned here, so the validator can check them later.
        mValidator.AddNotBlank(txtCoreEndPointName, App.Configuration.CoreEndPointName)

        mValidator.AddIPAddress(txtPrinterIPAddr, App.Configuration.PrinterIPAddress)
        cbEnableVerboseLogging.Checked = App.Configuration.VerboseLoggingEnabled

        txtDataFilepath.Text = App.Configuration.DataFolderFilePath
        txtSuccessPath.Text = App.Configuration.SuccessFolderFilePath
        txtFailPath.Text = App.Configuration.FailureFolderFilePath
        txtGlobalSuccess.Text = App.Configuration.GlobalSuccessFolderFilePath
        nudReadTime.Value = App.Configuration.TimeBetweenReads_Seconds
        txtLocation.Text = App.Configuration.Location
    End Sub

    ''' <summary>
    ''' Only the core endpoint control is checked. On failure it brings up the page named
    ''' "tabComponets", focuses the box and returns False so btnOK_Click does not save.
    ''' </summary>
    Private Function ValidateSettings() As Boolean

        If Not mValidator.IsControlValid(txtCoreEndPointName) Then
            Windows.Forms.BigMessageBox.Show("CabineTRACK™ Core IP Address is Invalid or Blank! Please Correct.", "Error...",
                                             MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions))
            tbcPanels.SelectedTab = tbcPanels.TabPages("tabComponets")
            txtCoreEndPointName.Select()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' General settings are written first. Each folder path is then taken only if the directory
    ''' exists; otherwise a message is shown and the old stored path is kept. The second Write
    ''' persists the paths that were accepted. Exceptions are logged and shown, not rethrown.
    ''' </summary>
    Private Sub SaveAppSettings()
        Try


            App.Configuration.MessageTimeOut_Seconds = CInt(nudMsgTimeOut.Value)
            App.Configuration.CoreEndPointName = txtCoreEndPointName.Text
            App.Configuration.PrinterIPAddress = txtPrinterIPAddr.Text
            App.Configuration.VerboseLoggingEnabled = cbEnableVerboseLogging.Checked
            App.Configuration.TimeBetweenReads_Seconds = CInt(nudReadTime.Value)

            App.Configuration.Location = txtLocation.Text
            App.Configuration.Write()

            If System.IO.Directory.Exists(txtDataFilepath.Text) Then
                App.Configuration.DataFolderFilePath = txtDataFilepath.Text
            Else
                MessageBox.Show("Data Folder File Path Does Not Exist")

            End If
            If System.IO.Directory.Exists(txtSuccessPath.Text) Then
                App.Configuration.SuccessFolderFilePath = txtSuccessPath.Text
            Else
                MessageBox.Show("Success Folder File Path Does Not Exist")
            End If
            If System.IO.Directory.Exists(txtFailPath.Text) Then
                App.Configuration.FailureFolderFilePath = txtFailPath.Text
            Else
                MessageBox.Show("Failures Folder File Path Does Not Exist")
            End If
            If System.IO.Directory.Exists(txtGlobalSuccess.Text) Then
                App.Configuration.GlobalSuccessFolderFilePath = txtGlobalSuccess.Text
            Else
                MessageBox.Show("Global Success Folder File Path Does Not Exist")
            End If

            App.Configuration.Write()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in frmOptions.SaveAppSettings:  Error: {0}", ex.Message & vbCrLf & ex.ToString)
            Windows.Forms.BigMessageBox.Show("Error Saving Settngs" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions))
        End Try
    End Sub


    Private Overloads Sub SetCurrentTab(but As Button)
        If but IsNot Nothing Then
            ' Maps the button name to its page name by dropping the first three characters;
            ' btnSecurity becomes tabSecurity. Names shorter than three characters make Substring
            ' throw.
            SetCurrentTab(TryCast(FindControlInContainer(tbcPanels, "tab" & but.Name.Substring(3)), TabPage), but)
        End If
    End Sub

    Private Overloads Sub SetCurrentTab(t As TabPage, but As Button)


        ' Does nothing for Nothing or for the page already shown, which stops repeated selection
        ' from the validator or menu.
        If t IsNot Nothing AndAlso Not t.Equals(mCurrentTab) Then
            tbcPanels.SelectedTab = t
            mCurrentTab = t

            ' With no button given, as when called from the validator, the button is found from
            ' the page name so the heading can still use its text.
            If but Is Nothing Then but = FindButtonInTableLayoutPanel(tlpMenu, TabPageToButtonName(t))

            If but IsNot Nothing Then
                lblOptionName.Text = but.Text & " Options"
            Else
                lblOptionName.Text = "ERROR!"
            End If
        End If
    End Sub


    Private Function FindButtonInTableLayoutPanel(tp As TableLayoutPanel, name As String) As Button
        If tp Is Nothing Then
            Return Nothing
        Else
            Return TryCast(FindControlInContainer(tp, name), Button)
        End If
    End Function

    ''' <summary>
    ''' Checks all direct children first, then searches each child's subtree in order, returning the
    ''' first match or Nothing. A control found directly is preferred over a deeper one with the
    ''' same name.
    ''' </summary>
    Private Function FindControlInContainer(ctrl As Control, name As String) As Control


        For Each c As Control In ctrl.Controls
            If c.Name = name Then Return c
        Next

        For Each c As Control In ctrl.Controls
            Dim c2 As Control = FindControlInContainer(c, name)
            If Not c2 Is Nothing Then Return c2
        Next

        Return Nothing

    End Function

    Private Function TabPageToButtonName(tab As TabPage) As String
        ' Reverse of the mapping in SetCurrentTab: tabGeneral becomes btnGeneral.
        Return "btn" & tab.Name.Substring(3)
    End Function


    Private Sub btnSideMenu_Click(sender As Object, e As EventArgs) Handles btnGeneral.Click, btnComponets.Click, btnSecurity.Click

        ' If sender is not a Button, TryCast gives Nothing and GUISetSelectedOperationButton only
        ' resets the colours.
        Dim but As Button = TryCast(sender, Button)
        GUISetSelectedOperationButton(but)
    End Sub


    Private Sub GUISetSelectedOperationButton(SelectedButton As Button)

        ' The loop variable is typed Button, so every control in tlpMenu must be a Button or the
        ' cast throws.
        For Each but As Button In tlpMenu.Controls
            but.BackColor = SystemColors.Control
        Next

        If SelectedButton IsNot Nothing Then
            SelectedButton.BackColor = Color.LightGreen
            Call SetCurrentTab(SelectedButton)
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the hours and minutes parts; days, seconds and milliseconds are dropped, so
    ''' 1.02:30:45 becomes 02:30:00.
    ''' </summary>
    Private Shared Function TimeWithoutSeconds(Time As TimeSpan) As TimeSpan
        Return New TimeSpan(Time.Hours, Time.Minutes, 0)
    End Function


    Private Sub txtHostIPAdrs_GotFocus(sender As Object, e As EventArgs) Handles _
        txtSQLConnectionString.GotFocus, txtCurrentPassword.GotFocus, txtNewPassword1.GotFocus, txtNewPassword2.GotFocus, txtCoreEndPointName.GotFocus


    End Sub

    ''' <summary>
    ''' Image 0 marks checked and 1 unchecked. This also runs when LoadAppSettings changes the
    ''' Checked value.
    ''' </summary>
    Private Sub cbEnableVerboseLogging_CheckedChanged_1(sender As Object, e As EventArgs) Handles cbEnableVerboseLogging.CheckedChanged
        If cbEnableVerboseLogging.Checked Then
            cbEnableVerboseLogging.ImageIndex = 0
        Else
            cbEnableVerboseLogging.ImageIndex = 1
        End If
    End Sub

    Private Sub btnFilepaths_Click(sender As Object, e As EventArgs) Handles btnFilepaths.Click
        Dim but As Button = TryCast(sender, Button)
        GUISetSelectedOperationButton(but)
    End Sub

    ''' <summary>
    ''' Folder pickers each fill one path box; If(path, "") turns Nothing into an empty string. A
    ''' chosen folder is only checked for existence later, in SaveAppSettings.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog() ' open dialogue 
        Dim result As DialogResult = fbd.ShowDialog() ' show the dialogue and wait for user input 
        If result = DialogResult.OK Then
            Dim path As String = fbd.SelectedPath 'set the path 
            txtSuccessPath.Text = If(path, "")
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog() ' open dialogue 
        Dim result As DialogResult = fbd.ShowDialog() ' show the dialogue and wait for user input 
        If result = DialogResult.OK Then
            Dim path As String = fbd.SelectedPath 'set the path 
            txtFailPath.Text = If(path, "")
        End If
    End Sub

    Private Sub btnFileBrowse_Click(sender As Object, e As EventArgs) Handles btnFileBrowse.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog() ' open dialogue 
        Dim result As DialogResult = fbd.ShowDialog() ' show the dialogue and wait for user input 
        If result = DialogResult.OK Then
            Dim path As String = fbd.SelectedPath 'set the path 
            txtDataFilepath.Text = If(path, "")
        End If
    End Sub

    Private Sub btn3_Click(sender As Object, e As EventArgs) Handles btn3.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog() ' open dialogue 
        Dim result As DialogResult = fbd.ShowDialog() ' show the dialogue and wait for user input 
        If result = DialogResult.OK Then
            Dim path As String = fbd.SelectedPath 'set the path 
            txtDisplacedPath.Text = If(path, "")
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog() ' open dialogue 
        Dim result As DialogResult = fbd.ShowDialog() ' show the dialogue and wait for user input 
        If result = DialogResult.OK Then
            Dim path As String = fbd.SelectedPath 'set the path 
            txtGlobalSuccess.Text = If(path, "")
        End If
    End Sub

    Private Sub frmOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
