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
        Dim Provider As New ConfigurationFileConfigurationProvider(Of AppConfig) With {
            .ConfigurationFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".config"),
            .ConfigurationSection = "AppConfig"}
        App.Configuration.Provider = Provider
        Return Provider
    End Function

    Private Shared Function ReadConfig(Provider As IConfigurationProvider) As AppConfig
        Dim Config As New AppConfig()
        Provider.Read(Config)
        Return Config
    End Function

    Friend Shared Function PumpUntil(Condition As Func(Of Boolean), Optional Seconds As Integer = 30) As Boolean
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        While Watch.Elapsed.TotalSeconds < Seconds
            Application.DoEvents()
            If Condition() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return False
    End Function

    Private Shared Function Ctl(Of T As Control)(Frm As Form, Name As String) As T
        Return CType(Frm.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' Clicks after the current event returns, so a dialog it opens runs its own loop.
    ''' </summary>
    Private Shared Sub PostClick(Frm As Form, Btn As Button)
        Frm.BeginInvoke(New MethodInvoker(AddressOf Btn.PerformClick))
    End Sub

    Private Shared Function Post(Frm As Form, ButtonName As String) As Boolean
        PostClick(Frm, Ctl(Of Button)(Frm, ButtonName))
        Return True
    End Function

    Private Shared Function Names(Lvw As ListView) As String
        Return String.Join(",", Lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    Private Shared Sub SelectStation(Lvw As ListView, Name As String)
        For Each Item As ListViewItem In Lvw.Items
            Item.Selected = (Item.Text = Name)
        Next
    End Sub

    Private Shared Function TopForm() As Form
        Return Application.OpenForms(Application.OpenForms.Count - 1)
    End Function

#End Region

    <Fact>
    Public Sub StationListFollowsViewOrderAndStationChanged()
        UseTempConfig()
        App.Configuration.StationViewOrder = "S3,S1"
        Using Core As New CoreHost("S1", "S2", "S3")
            Using Frm As New frmMain()
                Frm.Show()
                Dim Lvw As ListView = Ctl(Of ListView)(Frm, "lvwStations")
                Assert.True(PumpUntil(Function() Lvw.Items.Count = 3), "stations listed")
                Assert.Equal("S3,S1,S2", Names(Lvw))
                Assert.Equal("Off-line", Lvw.Items("S2").SubItems(3).Text)

                Core.Authenticate("KEY-S2")
                Assert.True(PumpUntil(Function() Lvw.Items("S2")?.SubItems(3).Text = "On-line"), "S2 on-line")
                Assert.Equal("S3,S1,S2", Names(Lvw))
                Frm.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EditStationsAddsEditsDeletesThroughCoreAndKeepsOrder()
        Dim Provider = UseTempConfig()
        App.Configuration.StationViewOrder = ""
        Using Core As New CoreHost("S1", "S2")
            Using Frm As New frmMain()
                Frm.Show()
                Dim Lvw As ListView = Ctl(Of ListView)(Frm, "lvwStations")
                Assert.True(PumpUntil(Function() Lvw.Items.Count = 2))

                ' Each step waits for its dialog on top, acts, and reports done.
                Dim Steps As New Queue(Of Func(Of Form, Boolean))
                Steps.Enqueue(Function(f) TypeOf f Is frmEditStations AndAlso Ctl(Of ListView)(f, "lvwStations").Items.Count = 2 AndAlso Post(f, "btnNew"))
                Steps.Enqueue(Function(f)
                                  If f.Text <> "New Station" Then Return False
                                  Ctl(Of TextBox)(f, "txtName").Text = "S3"
                                  Ctl(Of TextBox)(f, "txtDescription").Text = "Third"
                                  Ctl(Of TextBox)(f, "txtStationType").Text = "Printer"
                                  Ctl(Of RichTextBox)(f, "rtxActivationKey").Text = Convert.ToBase64String(Encoding.UTF8.GetBytes("SN3"))
                                  Ctl(Of RichTextBox)(f, "rtxLicenseKey").Text = "LIC3"
                                  Return Post(f, "btnOK")
                              End Function)
                Steps.Enqueue(Function(f)
                                  If Not TypeOf f Is frmEditStations OrElse Ctl(Of ListView)(f, "lvwStations").Items.Count <> 3 Then Return False
                                  SelectStation(Ctl(Of ListView)(f, "lvwStations"), "S3")
                                  Return Post(f, "btnEdit")
                              End Function)
                Steps.Enqueue(Function(f)
                                  If f.Text <> "Edit Station" Then Return False
                                  Ctl(Of TextBox)(f, "txtDescription").Text = "Third edited"
                                  Return Post(f, "btnOK")
                              End Function)
                Steps.Enqueue(Function(f)
                                  If Not TypeOf f Is frmEditStations OrElse Ctl(Of ListView)(f, "lvwStations").Items(2).SubItems(1).Text <> "Third edited" Then Return False
                                  SelectStation(Ctl(Of ListView)(f, "lvwStations"), "S1")
                                  Return Post(f, "btnDelete")
                              End Function)
                ' The "Are you sure" message box.
                Steps.Enqueue(Function(f)
                                  Dim Yes As Control = f.Controls.Cast(Of Control).FirstOrDefault(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = "Yes")
                                  If Yes Is Nothing Then Return False
                                  PostClick(f, CType(Yes, Button))
                                  Return True
                              End Function)
                Steps.Enqueue(Function(f)
                                  If Not TypeOf f Is frmEditStations OrElse Ctl(Of ListView)(f, "lvwStations").Items.Count <> 2 Then Return False
                                  SelectStation(Ctl(Of ListView)(f, "lvwStations"), "S3")
                                  Ctl(Of Button)(f, "btnMoveUp").PerformClick()
                                  Return Post(f, "btnClose")
                              End Function)
                Using Tmr As New Timer With {.Interval = 100}
                    AddHandler Tmr.Tick, Sub()
                                             If Steps.Count > 0 AndAlso Steps.Peek()(TopForm()) Then Steps.Dequeue()
                                         End Sub
                    Tmr.Start()
                    ' Returns when Edit Stations closes.
                    Frm.MainMenuStrip.Items(0).PerformClick()
                End Using
                Assert.Equal(0, Steps.Count)

                Dim Stations As List(Of StationMaster) = DBManager.GetStationList()
                Assert.Equal("S2,S3", String.Join(",", Stations.Select(Function(s) s.Name).OrderBy(Function(n) n)))
                Assert.Equal("Third edited", Stations.First(Function(s) s.Name = "S3").Description)
                Assert.Equal("S3,S2", ReadConfig(Provider).StationViewOrder)
                Assert.True(PumpUntil(Function() Names(Lvw) = "S3,S2"))
                Frm.Close()
            End Using
        End Using
        File.Delete(Provider.ConfigurationFile)
    End Sub

    <Fact>
    Public Sub OptionsDialogWritesConfiguration()
        Dim Provider = UseTempConfig()
        App.Configuration.StationViewOrder = "B,A"
        Using Frm As New frmOptions()
            Frm.Show()
            Application.DoEvents()
            Ctl(Of Button)(Frm, "btnOK").PerformClick()
        End Using
        Assert.Equal("B,A", ReadConfig(Provider).StationViewOrder)
        File.Delete(Provider.ConfigurationFile)
    End Sub

End Class
