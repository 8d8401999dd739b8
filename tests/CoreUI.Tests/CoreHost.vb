Imports System.ServiceModel
Imports Mono.Data.Sqlite
Imports RenleTro.Threading
Imports RenroVo.QuataRen.Core

''' <summary>
''' The Core service's own classes hosted in-process on the loopback endpoints of App.config, over
''' a fresh SQLite database made from the service's schema file and holding the given stations
''' (activation key "KEY-" &amp; name).
''' </summary>
Friend Class CoreHost
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly mUIHost As New ServiceHost(GetType(RenroVoCoreUIService))
    Private ReadOnly mEmbeddedHost As New ServiceHost(GetType(RenroVoCoreServiceEmbedded))
    Private ReadOnly mSysMgr As New SystemManager()

    Public Sub New(ParamArray Stations() As String)
        Directory.CreateDirectory(mFolder)
        ' Seeded on a thread of its own: Mono can leave a finished ambient transaction on this
        ' one, which SQLite would enlist in.
        Dim Seed As New Threading.Thread(Sub() SeedDatabase(Stations))
        Seed.Start()
        Seed.Join()
        RenroVo.QuataRen.Core.App.Configuration.SQLServer = mFolder
        mUIHost.Open()
        mEmbeddedHost.Open()
        mSysMgr.Start()
        ' The UI lists what the station manager holds, so wait until it has loaded the stations.
        CoreUITests.PumpUntil(Function() SystemManager.GetAllStations().Count = Stations.Length)
    End Sub

    Private Sub SeedDatabase(Stations() As String)
        Using Conn As New SqliteConnection("Data Source=" & Path.Combine(mFolder, "RenroVo_QuataRen.db"))
            Conn.Open()
            Using Cmd As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RenroVo_QuataRen.sql")), Conn)
                Cmd.ExecuteNonQuery()
            End Using
            For Each Name As String In Stations
                Using Cmd As New SqliteCommand("INSERT INTO StationMaster (Name, StationType, Description, CreationDate, ActivationKey) VALUES (@Name, 'Printer', @Name, datetime('now'), 'KEY-' || @Name)", Conn)
                    Cmd.Parameters.AddWithValue("@Name", Name)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A station coming on-line through the embedded endpoint, as a reader does: the token a
    ''' successful authentication stores (the licence stand-in validates none), then a status update.
    ''' </summary>
    Public Sub GoOnLine(Station As String)
        Dim Token As String = Guid.NewGuid().ToString()
        Using Conn As New SqliteConnection("Data Source=" & Path.Combine(mFolder, "RenroVo_QuataRen.db") & ";Enlist=N")
            Conn.Open()
            Using Cmd As New SqliteCommand("UPDATE StationMaster SET AuthToken = @Token WHERE Name = @Name", Conn)
                Cmd.Parameters.AddWithValue("@Token", Token)
                Cmd.Parameters.AddWithValue("@Name", Station)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim Client As New CoreServiceEmbeddedClient(New BasicHttpBinding(), mEmbeddedHost.Description.Endpoints(0).Address)
        Client.SetStationStatus(Token, New StationStatus With {.IsEnabled = True})
        Client.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ThreadManager.ShutdownThreads(5000, mSysMgr)
        mUIHost.Close()
        mEmbeddedHost.Close()
        Directory.Delete(mFolder, True)
    End Sub

End Class
