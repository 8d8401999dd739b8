Imports RenleTro.Utility
Imports Westwind.Utilities.Configuration

''' <summary>
''' The label-print station's jobs through frmMain and its dialogs, with the printer stand-in
''' (stubs/LabelPrinter) listening on 127.0.0.1:9100 and every folder and the settings file in a
''' temporary folder.
''' </summary>
Public Class LabelPrintTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own root, because xUnit builds a new instance of the class for every
    ''' test. The settings file, every configured folder and the printed-jobs folder all sit under
    ''' it, so no test sees another's files.
    ''' </summary>
    Private ReadOnly mRoot As String = Path.Combine(Path.GetTempPath(), "LabelPrintTests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Handed to the LabelPrinter process as its second argument. PrintedJobs reads the jobs it
    ''' writes from this folder; the constructor does not create it.
    ''' </summary>
    Private ReadOnly mPrinted As String = Path.Combine(mRoot, "printed")
    ''' <summary>
    ''' Started in the constructor and killed in Dispose, so one LabelPrinter process runs for the
    ''' life of each test.
    ''' </summary>
    Private ReadOnly mPrinter As Process

    ''' <summary>
    ''' The settings are redirected before any form is built. App.Configuration is shared, so every
    ''' form the test opens reads these values: loopback printer, temporary folders, and a stored
    ''' code for the password "right".
    ''' </summary>
    Public Sub New()
        Dim cfg = App.Configuration
        ' Any later save of the settings is written to the temporary folder.
        ' OptionsSavesSettingsAndChangesPassword reads the saved values back from there. The cast
        ' throws if the provider is of another kind.
        CType(cfg.Provider, ConfigurationFileConfigurationProvider(Of AppConfig)).ConfigurationFile = Path.Combine(mRoot, "LabelPrint.config")
        cfg.PrinterIPAddress = "127.0.0.1"
        cfg.DataFolderFilePath = Folder("Data")
        cfg.SuccessFolderFilePath = Folder("Success")
        cfg.FailureFolderFilePath = Folder("Failure")
        cfg.GlobalSuccessFolderFilePath = Folder("GlobalSuccess")
        ' The setting holds the HMAC of the password, not the password. The password-gate test and
        ' the options test both expect "right" to be accepted as the current password.
        cfg.InstalledResourceCode = Security.EncryptStringHMACSHA256AsBase64("right", "YOUR_HMAC_KEY")

        ' LabelPrinter.exe must be copied next to the test assembly.
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LabelPrinter.exe")
        ' The process runs under mono with the arguments "<exe>" 9100 "<printed folder>", each
        ' path quoted in case it contains spaces. Standard output is redirected so the next line
        ' can block until the process reports it is listening.
        mPrinter = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" 9100 ""{1}""", exe, mPrinted)) With {
                                 .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in prints its first line once it listens.
        mPrinter.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' The process is killed and waited for before the folder is deleted, so it no longer writes
    ''' into the printed folder while it is removed. The recursive delete also removes the settings
    ''' file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mPrinter.Kill()
        mPrinter.WaitForExit()
        Directory.Delete(mRoot, True)
    End Sub

    ''' <summary>
    ''' CreateDirectory returns the folder as it stands when it already exists. The full path is
    ''' returned so the settings hold absolute paths.
    ''' </summary>
    Private Function Folder(Name As String) As String
        Return Directory.CreateDirectory(Path.Combine(mRoot, Name)).FullName
    End Function

    ''' <summary>
    ''' Polls for up to 15 s and returns the contents of the job files, ordered by file name.
    ''' Application.DoEvents lets frmMain's pending window messages run on this thread, which is
    ''' also the UI thread, while the test waits. On timeout it returns whatever is there, so the
    ''' caller's Assert.Equal fails with the partial list instead of hanging.
    ''' </summary>
    Private Function PrintedJobs(Count As Integer) As String()
        Dim started = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Dim jobs = Directory.GetFiles(mPrinted).OrderBy(Function(f) f).ToArray()
            ' With Count = 1 the loop returns as soon as one file exists. It can return more than
            ' Count jobs if more have arrived by then.
            If jobs.Length >= Count OrElse started.ElapsedMilliseconds > 15000 Then Return jobs.Select(Function(f) File.ReadAllText(f)).ToArray()
            Threading.Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>Runs Action while a timer answers the dialogs it opens with Answer.</summary>
    Private Shared Sub WithDialogs(Answer As Action(Of Form), Action As Action)
        ' The Tick handler of a Windows Forms timer runs on the UI thread. While Action sits
        ' inside a ShowDialog call, the dialog's modal loop keeps pumping messages, so Tick still
        ' fires. Every 200 ms, each open modal form is passed to Answer. ToList takes a copy
        ' because Answer may close forms. A form that is still open is answered again on the next
        ' tick.
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList().ForEach(Answer)
            t.Start()
            Action()
        End Using
    End Sub

    ''' <summary>
    ''' Find searches nested containers as well. Single throws when no control, or more than one
    ''' control, has the name, and CType throws when the control is not a Button.
    ''' </summary>
    Private Shared Sub Click(f As Form, Name As String)
        CType(f.Controls.Find(Name, True).Single(), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ReadTimerPrintsDataFilesAndFilesThem()
        ' A data file is named after its handling unit. The same name is expected later in Success
        ' and GlobalSuccess.
        File.WriteAllText(Path.Combine(App.Configuration.DataFolderFilePath, "H0000000001.zpl"), "^XA^FDH0000000001^FS^XZ")
        Using main As New frmMain()
            main.Show()
            ' From here PrintedJobs pumps messages, so frmMain's handling of the data folder runs
            ' on this thread.
            main.setReadTimerInterval(100)
            Assert.Equal({"^XA^FDH0000000001^FS^XZ"}, PrintedJobs(1))
        End Using
        ' These checks run after the form is disposed. The file must be in both Success and
        ' GlobalSuccess, and the Data folder must be empty.
        Assert.True(File.Exists(Path.Combine(App.Configuration.SuccessFolderFilePath, "H0000000001.zpl")))
        Assert.True(File.Exists(Path.Combine(App.Configuration.GlobalSuccessFolderFilePath, "H0000000001.zpl")))
        Assert.Empty(Directory.GetFiles(App.Configuration.DataFolderFilePath))
    End Sub

    <Fact>
    Public Sub FileThePrinterRefusesLandsInFailure()
        ' The stand-in listens on 127.0.0.1 only, so nothing answers on 127.0.0.2.
        App.Configuration.PrinterIPAddress = "127.0.0.2"
        ' The file is meant to fail, because no printer answers at this address.
        File.WriteAllText(Path.Combine(App.Configuration.DataFolderFilePath, "H0000000002.zpl"), "^XA^XZ")
        Using main As New frmMain()
            main.Show()
            main.setReadTimerInterval(100)
            Dim started = Stopwatch.StartNew()
            ' Same wait as PrintedJobs: up to 15 s, pumping messages, until anything appears in
            ' Failure.
            Do Until Directory.GetFiles(App.Configuration.FailureFolderFilePath).Any() OrElse started.ElapsedMilliseconds > 15000
                Application.DoEvents()
            Loop
        End Using
        Assert.True(File.Exists(Path.Combine(App.Configuration.FailureFolderFilePath, "H0000000002.zpl")))
        ' A failed print must not reach GlobalSuccess.
        Assert.Empty(Directory.GetFiles(App.Configuration.GlobalSuccessFolderFilePath))
    End Sub

    <Fact>
    Public Sub ReprintSendsTheHandlingUnitsGlobalSuccessFileAgain()
        ' The file carries the handling unit plus a _1 suffix, while the test types only the bare
        ' number into txtHN.
        File.WriteAllText(Path.Combine(App.Configuration.GlobalSuccessFolderFilePath, "H1234567890_1.zpl"), "^XA^FDH1234567890^FS^XZ")
        ' Both forms are disposed at End Using, frm first.
        Using main As New frmMain(), frm As New frmReprint(main, False)
            main.Show()
            frm.Show()
            frm.Controls.Find("txtHN", True).Single().Text = "H1234567890"
            ' A printer that does not answer (nothing listens on 127.0.0.2) leaves the dialog open.
            App.Configuration.PrinterIPAddress = "127.0.0.2"
            ' Any modal dialog the failed reprint opens is closed by the timer, so Click returns.
            WithDialogs(Sub(f) f.Close(), Sub() Click(frm, "btnReprint"))
            Assert.True(frm.Visible, "dialog stays open after a failed reprint")
            App.Configuration.PrinterIPAddress = "127.0.0.1"
            ' The dialog that tells of the reprint is closed by the timer.
            WithDialogs(Sub(f) f.Close(), Sub() Click(frm, "btnReprint"))
        End Using
        Assert.Equal({"^XA^FDH1234567890^FS^XZ"}, PrintedJobs(1))
    End Sub

    <Fact>
    Public Sub PasswordGateOpensOptionsOnlyForTheRightPassword()
        Using main As New frmMain()
            main.Show()
            For Each pwd In {"wrong", "right"}
                ' Reset on each pass. The lambda captures the variable, not its value.
                Dim optionsOpened = False
                WithDialogs(Sub(f)
                                If TypeOf f Is frmEnterPassword Then
                                    CType(f, frmEnterPassword).Password = pwd
                                    Click(f, "btnOK")
                                Else
                                    optionsOpened = optionsOpened OrElse TypeOf f Is frmOptions
                                    f.Close()
                                End If
                            End Sub,
                            Sub() Click(main, "btnOptions"))
                Assert.Equal(pwd = "right", optionsOpened)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub OptionsSavesSettingsAndChangesPassword()
        ' The test changes the IP address and the password ("right" → "new"), then clicks OK.
        ' After that, only the settings file is checked.
        Using main As New frmMain(), frm As New frmOptions(main, False)
            main.Show()
            frm.Show()
            frm.Controls.Find("txtPrinterIPAddr", True).Single().Text = "127.0.0.3"
            Click(frm, "btnSecurity")
            frm.Controls.Find("txtCurrentPassword", True).Single().Text = "right"
            frm.Controls.Find("txtNewPassword1", True).Single().Text = "new"
            frm.Controls.Find("txtNewPassword2", True).Single().Text = "new"
            Click(frm, "btnSetNewPassword")
            Click(frm, "btnOK")
        End Using

        ' Read back from the file, as the next start would.
        Dim saved As New AppConfig()
        ' A separate provider with a fresh AppConfig reads the same file, so the values come from
        ' disk and not from the shared in-memory configuration.
        Dim provider As New ConfigurationFileConfigurationProvider(Of AppConfig) With {
            .ConfigurationFile = CType(App.Configuration.Provider, ConfigurationFileConfigurationProvider(Of AppConfig)).ConfigurationFile,
            .ConfigurationSection = "AppConfig"}
        provider.Read(saved)
        Assert.Equal("127.0.0.3", saved.PrinterIPAddress)
        ' The file must hold the HMAC of the new password under the same key, not the password
        ' text.
        Assert.Equal(Security.EncryptStringHMACSHA256AsBase64("new", "YOUR_HMAC_KEY"), saved.InstalledResourceCode)
    End Sub

End Class
