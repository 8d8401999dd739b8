Imports System.Text
Imports Westwind.Utilities.Configuration

''' <summary>
''' Drives the admin UI's forms headless (Xvfb): the forms' own handlers run, the test only clicks
''' and pumps the message loop while it waits.
''' </summary>
Public Class CoreUITests

#Region "Helpers"

    ''' <summary>
    ''' Points App.Configuration at a fresh temporary file, so no test writes the machine's settings.
    ''' </summary>
    Private Shared Function UseTempConfig() As ConfigurationFileConfigurationProvider(Of AppConfig)
        ' The section name and the temporary file together decide what Write saves and what
        ' ReadConfig reads back.
        Dim Provider As New ConfigurationFileConfigurationProvider(Of AppConfig) With {
            .ConfigurationFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".config"),
            .ConfigurationSection = "AppConfig"}
        ' Only the provider is replaced; settings already in memory stay as they are until
        ' something writes them.
        App.Configuration.Provider = Provider
        Return Provider
    End Function

    Private Shared Function ReadConfig(Provider As IConfigurationProvider) As AppConfig
        Dim Config As New AppConfig()
        ' A separate instance, initialised from the provider, holds only what reached the file. It
        ' is not affected by the in-memory App.Configuration, so assertions on it show what was
        ' actually saved.
        Config.Initialize(Provider)
        Return Config
    End Function

    Friend Shared Function PumpUntil(Condition As Func(Of Boolean), Optional Seconds As Integer = 30) As Boolean
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        While Watch.Elapsed.TotalSeconds < Seconds
            ' DoEvents runs posted BeginInvoke work and timer ticks on the test thread while it
            ' waits. The result is True as soon as Condition holds and False once Seconds (30 by
            ' default) have passed, with a 20 ms sleep between polls.
            Application.DoEvents()
            If Condition() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return False
    End Function

    Private Shared Function Ctl(Of T As Control)(Frm As Form, Name As String) As T
        ' The search is recursive, so it finds controls inside tab pages. A missing name throws
        ' IndexOutOfRangeException from the empty result array.
        Return CType(Frm.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' Clicks after the current event returns, so a dialog it opens runs its own loop.
    ''' </summary>
    Private Shared Sub PostClick(Frm As Form, Btn As Button)
        ' Posting lets the current timer tick return first, so a modal dialog opened by the click
        ' does not block the step-runner inside its own tick.
        Frm.BeginInvoke(New MethodInvoker(AddressOf Btn.PerformClick))
    End Sub

    Private Shared Function Post(Frm As Form, ButtonName As String) As Boolean
        PostClick(Frm, Ctl(Of Button)(Frm, ButtonName))
        ' Post always returns True, so a step can end with AndAlso Post(...) and count as done.
        Return True
    End Function

    Private Shared Function Names(Lvw As ListView) As String
        ' The texts are joined in row order, so a comparison checks the order as well as the
        ' membership.
        Return String.Join(",", Lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    Private Shared Sub SelectStation(Lvw As ListView, Name As String)
        For Each Item As ListViewItem In Lvw.Items
            ' Every other item is deselected, so exactly the named station is selected when it is
            ' present.
            Item.Selected = (Item.Text = Name)
        Next
    End Sub

    Private Shared Function TopForm() As Form
        ' The last entry in OpenForms is taken to be the dialog currently on top.
        Return Application.OpenForms(Application.OpenForms.Count - 1)
    End Function

    ''' <summary>
    ''' Runs Act, closes the message box it opens and returns the box's caption.
    ''' </summary>
    Private Shared Function MessageCaption(Act As Action) As String
        Dim Caption As String = Nothing
        ' The timer keeps ticking while the modal message box runs its own loop inside Act. It
        ' closes the first box it sees and records that box's caption. Later boxes are ignored
        ' once Caption is set, and the result stays Nothing if no box appears.
        Using Tmr As New Timer With {.Interval = 100}
            AddHandler Tmr.Tick, Sub()
                                     If Caption Is Nothing AndAlso TopForm().GetType().Name = "MessageBoxForm" Then
                                         Caption = TopForm().Text
                                         TopForm().Close()
                                     End If
                                 End Sub
            Tmr.Start()
            Act()
        End Using
        Return Caption
    End Function

#End Region

    <Fact>
    Public Sub StationListFollowsViewOrderAndStationChanged()
        UseTempConfig()
        ' The order is set before the form loads, so the first fill already uses it.
        App.Configuration.StationViewOrder = "S3,S1"
        Using Core As New CoreHost("S1", "S2", "S3")
            Using Frm As New frmMain()
                Frm.Show()
                Dim Lvw As ListView = Ctl(Of ListView)(Frm, "lvwStations")
                ' Trace: order "S3,S1" with stations S1,S2,S3 gives S3 and S1 first, then S2 in
                ' the Core's order.
                Assert.True(PumpUntil(Function() Lvw.Items.Count = 3), "stations listed")
                Assert.Equal("S3,S1,S2", Names(Lvw))
                ' Sub-item 3 is the State column. S2 has had no status update yet, so it shows
                ' Off-line.
                Assert.Equal("Off-line", Lvw.Items("S2").SubItems(3).Text)

                Core.GoOnLine("S2")
                ' The null-conditional guards the moment between a row's removal and its
                ' re-addition.
                Assert.True(PumpUntil(Function() Lvw.Items("S2")?.SubItems(3).Text = "On-line"), "S2 on-line")
                Assert.Equal("S3,S1,S2", Names(Lvw))
                ' Closing before the using blocks end unhooks the callbacks and stops the UI
                ' control before CoreHost shuts the service down.
                Frm.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EditStationsAddsEditsDeletesThroughCoreAndKeepsOrder()
        Dim Provider = UseTempConfig()
        ' With an empty order the list follows the Core, which makes the final order, S3,S2, come
        ' only from the Move Up click.
        App.Configuration.StationViewOrder = ""
        Using Core As New CoreHost("S1", "S2")
            Using Frm As New frmMain()
                Frm.Show()
                Dim Lvw As ListView = Ctl(Of ListView)(Frm, "lvwStations")
                Assert.True(PumpUntil(Function() Lvw.Items.Count = 2))

                ' Each step waits for its dialog on top, acts, and reports done.
                Dim Steps As New Queue(Of Func(Of Form, Boolean))
                Dim EditedIP As String = Nothing
                Steps.Enqueue(Function(f) TypeOf f Is frmEditStations AndAlso Ctl(Of ListView)(f, "lvwStations").Items.Count = 2 AndAlso Post(f, "btnNew"))
                Steps.Enqueue(Function(f)
                                  If f.Text <> "New Station" Then Return False
                                  Ctl(Of TextBox)(f, "txtName").Text = "S3"
                                  Ctl(Of TextBox)(f, "txtDescription").Text = "Third"
                                  Ctl(Of TextBox)(f, "txtStationType").Text = "Printer"
                                  ' The activation key is entered as Base64 text.
                                  Ctl(Of RichTextBox)(f, "rtxActivationKey").Text = Convert.ToBase64String(Encoding.UTF8.GetBytes("SN3"))
                                  Ctl(Of RichTextBox)(f, "rtxLicenseKey").Text = "LIC3"
                                  Return Post(f, "btnOK")
                              End Function)
                Steps.Enqueue(Function(f)
                                  If Not TypeOf f Is frmEditStations OrElse Ctl(Of ListView)(f, "lvwStations").Items.Count <> 3 Then Return False
                                  ' An IP address, as a station's authentication stores it; the edit must keep it.
                                  Using Conn As New Mono.Data.Sqlite.SqliteConnection("Enlist=N;Data Source=" & Path.Combine(RenroVo.QuataRen.Core.App.Configuration.SQLServer, "RenroVo_QuataRen.db")),
                                        Cmd As New Mono.Data.Sqlite.SqliteCommand("UPDATE StationMaster SET IPAddress = '10.0.0.3' WHERE Name = 'S3'", Conn)
                                      Conn.Open()
                                      Cmd.ExecuteNonQuery()
                                  End Using
                                  SelectStation(Ctl(Of ListView)(f, "lvwStations"), "S3")
                                  Return Post(f, "btnEdit")
                              End Function)
                Steps.Enqueue(Function(f)
                                  If f.Text <> "Edit Station" Then Return False
                                  Ctl(Of TextBox)(f, "txtDescription").Text = "Third edited"
                                  Return Post(f, "btnOK")
                              End Function)
                Steps.Enqueue(Function(f)
                                  ' S3 was added last, so it is row 2. Sub-item 1 is the
                                  ' description and sub-item 2 is the IP address.
                                  If Not TypeOf f Is frmEditStations OrElse Ctl(Of ListView)(f, "lvwStations").Items(2).SubItems(1).Text <> "Third edited" Then Return False
                                  EditedIP = Ctl(Of ListView)(f, "lvwStations").Items(2).SubItems(2).Text
                                  SelectStation(Ctl(Of ListView)(f, "lvwStations"), "S1")
                                  Return Post(f, "btnDelete")
                              End Function)
                ' The "Are you sure" message box.
                Steps.Enqueue(Function(f)
                                  ' The message box's Yes button is found by its text with the &
                                  ' mnemonic removed.
                                  Dim Yes As Control = f.Controls.Cast(Of Control).FirstOrDefault(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = "Yes")
                                  If Yes Is Nothing Then Return False
                                  PostClick(f, CType(Yes, Button))
                                  Return True
                              End Function)
                Steps.Enqueue(Function(f)
                                  If Not TypeOf f Is frmEditStations OrElse Ctl(Of ListView)(f, "lvwStations").Items.Count <> 2 Then Return False
                                  SelectStation(Ctl(Of ListView)(f, "lvwStations"), "S3")
                                  ' After the delete the rows are S2,S3. Moving S3 up gives S3,S2.
                                  ' This click opens no dialog, so it runs directly; only Close is
                                  ' posted.
                                  Ctl(Of Button)(f, "btnMoveUp").PerformClick()
                                  Return Post(f, "btnClose")
                              End Function)
                Using Tmr As New Timer With {.Interval = 100}
                    ' The tick runs every 100 ms while the Edit Stations dialog and the dialogs it
                    ' opens run their own modal loops.
                    AddHandler Tmr.Tick, Sub()
                                             If Steps.Count > 0 AndAlso Steps.Peek()(TopForm()) Then Steps.Dequeue()
                                         End Sub
                    Tmr.Start()
                    ' Returns when Edit Stations closes.
                    Frm.MainMenuStrip.Items(0).PerformClick()
                End Using
                ' Every step ran, so no dialog was skipped.
                Assert.Equal(0, Steps.Count)
                Assert.Equal("10.0.0.3", EditedIP)

                Dim Stations As List(Of StationMaster) = DBManager.GetStationList()
                ' The names are sorted, so this checks membership in the database and not the
                ' order.
                Assert.Equal("S2,S3", String.Join(",", Stations.Select(Function(s) s.Name).OrderBy(Function(n) n)))
                Assert.Equal("Third edited", Stations.First(Function(s) s.Name = "S3").Description)
                ' The order was saved to the temporary file, not just changed in memory.
                Assert.Equal("S3,S2", ReadConfig(Provider).StationViewOrder)
                Assert.True(PumpUntil(Function() Names(Lvw) = "S3,S2"))
                Frm.Close()
            End Using
        End Using
        ' CoreHost has already deleted its own folder; only the temporary settings file is left.
        File.Delete(Provider.ConfigurationFile)
    End Sub

    <Fact>
    Public Sub OptionsDatabaseTabRefusesBlankDatabaseKeepsWhatIsSavedAndReopensWithIt()
        Dim Provider = UseTempConfig()
        App.Configuration.StationViewOrder = "B,A"
        Using Frm As New frmOptions()
            Frm.Show()
            Ctl(Of TextBox)(Frm, "txtRenroVoSQLDataSource").Text = "/srv/sql"
            ' A catalog of a single space counts as blank and must be refused.
            Ctl(Of TextBox)(Frm, "txtRenroVoInitialCatalog").Text = " "
            Ctl(Of CheckBox)(Frm, "chkRenroVoUseSqlLogin").Checked = True
            Ctl(Of TextBox)(Frm, "txtRenroVoSqlUser").Text = "renrovo"
            Ctl(Of TextBox)(Frm, "txtRenroVoSQLPassword").Text = "secret"
            ' MessageCaption closes the validation box, so the click returns without the dialog
            ' closing.
            Assert.Equal("Validation Error", MessageCaption(AddressOf Ctl(Of Button)(Frm, "btnOK").PerformClick))
            Assert.True(Frm.Visible, "dialog stays open")
            Ctl(Of TextBox)(Frm, "txtRenroVoInitialCatalog").Text = "RenroVo_Other"
            ' With a real catalog name, OK saves and closes the dialog.
            Ctl(Of Button)(Frm, "btnOK").PerformClick()
        End Using

        ' As on the next start: the settings come from the file.
        App.Configuration = ReadConfig(Provider)
        ' StationViewOrder was set only in memory before the dialog saved, so finding it in the
        ' file shows that the save writes the whole configuration.
        Assert.Equal("B,A", App.Configuration.StationViewOrder)
        ' Choosing the SQL login saves integrated security as off.
        Assert.False(App.Configuration.SQLIntegratedSecurity)
        Using Frm As New frmOptions()
            Frm.Show()
            Assert.Equal("/srv/sql", Ctl(Of TextBox)(Frm, "txtRenroVoSQLDataSource").Text)
            Assert.Equal("RenroVo_Other", Ctl(Of TextBox)(Frm, "txtRenroVoInitialCatalog").Text)
            Assert.True(Ctl(Of CheckBox)(Frm, "chkRenroVoUseSqlLogin").Checked)
            Assert.Equal("renrovo", Ctl(Of TextBox)(Frm, "txtRenroVoSqlUser").Text)
            Assert.Equal("secret", Ctl(Of TextBox)(Frm, "txtRenroVoSQLPassword").Text)
        End Using
        File.Delete(Provider.ConfigurationFile)
    End Sub

    <Fact>
    Public Sub TestConnectionStringOpensAnExistingDatabaseOnly()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Folder)
        ' An empty SQLite file is enough for the catalog RenroVo_QuataRen to exist in Folder.
        Mono.Data.Sqlite.SqliteConnection.CreateFile(Path.Combine(Folder, "RenroVo_QuataRen.db"))
        Using Frm As New frmOptions()
            Frm.Show()
            ' A button on a tab page that is not shown does not click.
            Ctl(Of TabControl)(Frm, "xtcMenu").SelectedTab = Ctl(Of TabPage)(Frm, "tabDatabase")
            Ctl(Of TextBox)(Frm, "txtRenroVoSQLDataSource").Text = Folder
            Ctl(Of TextBox)(Frm, "txtRenroVoInitialCatalog").Text = "RenroVo_QuataRen"
            Ctl(Of CheckBox)(Frm, "chkRenroVoUseSqlLogin").Checked = False
            Dim Test As Action = AddressOf Ctl(Of Button)(Frm, "btnRenroVoTestSqlConnectionString").PerformClick
            Assert.Equal("Success", MessageCaption(Test))
            Ctl(Of TextBox)(Frm, "txtRenroVoInitialCatalog").Text = "NoSuchDatabase"
            ' A catalog with no file behind it gives the error caption rather than a new database.
            Assert.Equal("Error...", MessageCaption(Test))
        End Using
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub TrayManagerTakesALongCaptionAndLetsTheFormCloseWhileDisabled()
        Using Frm As New Form With {.Text = New String("x"c, 50)}
            Frm.Show()
            ' MinimizeOnClose is set, yet the form must still close because the manager was built
            ' with False.
            Dim Tray As New MinToSysTrayMgr(Frm, False) With {.MinimizeOnClose = True}
            Frm.Close()
            Assert.False(Frm.Visible, "closed")
        End Using
    End Sub

    <Fact>
    Public Sub UIControlSeesTheCoreGoAndComeBack()
        Dim Ctrl As New CoreUIClientControl("NetTcp_CoreUIService")
        ' The control is created before the Core exists, and it connects once the host's endpoints
        ' are open.
        Dim Core As New CoreHost("S1")
        Ctrl.Start()
        Assert.True(PumpUntil(Function() Ctrl.IsConnected), "connected")
        ' Disposing closes both endpoints, so the control must notice that the Core has gone.
        Core.Dispose()
        Assert.True(PumpUntil(Function() Not Ctrl.IsConnected), "not connected once the Core has gone")
        Using Core2 As New CoreHost("S1")
            ' A second host on the same endpoints must be picked up again without restarting the
            ' control.
            Assert.True(PumpUntil(Function() Ctrl.GetAllStations().Count = 1), "connected again")
        End Using
        ' The control is shut down last, after the second host has been disposed.
        RenleTro.Threading.ThreadManager.ShutdownThreads(5000, Ctrl)
    End Sub

End Class
