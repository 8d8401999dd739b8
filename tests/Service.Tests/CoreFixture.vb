Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports Mono.Data.Sqlite

''' <summary>
''' Hosts the service's three classes on loopback with the bindings of its App.config (own ports and
''' database file, so a running service is not disturbed) and starts SystemManager as SvcMain.OnStart does.
''' </summary>
Public Class CoreFixture
    Implements IDisposable

    ''' <summary>
    ''' The ports are fixed. CoreServiceTests builds its clients from these same constants.
    ''' </summary>
    Public Const CoreUri As String = "net.tcp://localhost:20151/RenroVo/Core"
    Public Const EmbeddedUri As String = "http://localhost:20152/RenroVo/CoreEmbedded"
    Public Const UIUri As String = "net.tcp://localhost:20153/RenroVo/CoreUI"
    ''' <summary>
    ''' xUnit creates one fixture for each test class that uses it, so every test in that class
    ''' shares this database. That is why each test uses its own asset IDs.
    ''' </summary>
    Public ReadOnly DbFolder As String = Path.Combine(Path.GetTempPath(), "RenroVoServiceTests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mHosts As New List(Of ServiceHost)
    Private ReadOnly mSysMgr As New SystemManager

    ''' <summary>
    ''' The order matters. The database file, schema and seed rows exist before SQLServer is set,
    ''' the hosts open and SystemManager starts, so the service loads the three seeded stations;
    ''' WaitFor holds until it has.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(DbFolder)
        SqliteConnection.CreateFile(Path.Combine(DbFolder, "RenroVo_QuataRen.db"))
        Sql(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RenroVo_QuataRen.sql")))
        ' Station1 has no licence, Station2 has 'LICENCE-2', and Station3 is the only Reader. The
        ' authentication and station tests depend on these rows.
        Sql("INSERT INTO StationMaster (Name, StationType, Description, ActivationKey, LicenseKey) VALUES " &
            "('Station1', 'Printer', 'One', 'KEY1', NULL), ('Station2', 'Printer', 'Two', 'KEY2', 'LICENCE-2'), ('Station3', 'Reader', 'Three', 'KEY3', NULL)")
        ' SQLServer is given the folder, not the file. Tests point it at a folder that does not
        ' exist to make the database unavailable.
        App.Configuration.SQLServer = DbFolder
        QuataRen96Factory.Register()
        Host(GetType(RenroVoCoreService), GetType(ICoreService), New NetTcpBinding(SecurityMode.None), CoreUri)
        Host(GetType(RenroVoCoreServiceEmbedded), GetType(ICoreServiceEmbedded), New BasicHttpBinding(), EmbeddedUri)
        Host(GetType(RenroVoCoreUIService), GetType(ICoreUIService), New NetTcpBinding(SecurityMode.None), UIUri)
        mSysMgr.Start()
        WaitFor(Function() SystemManager.GetAllStations().Count = 3)
    End Sub

    ''' <summary>
    ''' Each service type gets its own ServiceHost with a single endpoint. The hosts are kept so
    ''' Dispose can close them. Open throws if the port is already in use.
    ''' </summary>
    Private Sub Host(Service As Type, Contract As Type, Binding As Channels.Binding, Uri As String)
        Dim h As New ServiceHost(Service)
        h.AddServiceEndpoint(Contract, Binding, Uri)
        h.Open()
        mHosts.Add(h)
    End Sub

    ''' <summary>
    ''' Runs SQL on the test database; returns the first column of the first row. Enlist=N: on Mono the
    ''' thread that opened the hosts is left with an ambient transaction, which would swallow these writes.
    ''' </summary>
    Public Function Sql(Text As String, ParamArray Params() As Object) As Object
        ' A new connection is opened for each call. Params are bound in order as @p0, @p1, and so
        ' on; for example, Token's UPDATE binds the token as @p0 and the station as @p1.
        ' ExecuteScalar gives DBNull for a NULL value, and a Long for COUNT(*), which is why tests
        ' compare with 3L.
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(DbFolder, "RenroVo_QuataRen.db") & ";Enlist=N")
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = Text
                For i = 0 To Params.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, Params(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Writes a fresh token into StationMaster.AuthToken, as a successful authentication would.</summary>
    Public Function Token(Station As String) As String
        ' The token is written straight to the table, without any authentication call. It replaces
        ' any token the station already had.
        Dim t = Guid.NewGuid().ToString()
        Sql("UPDATE StationMaster SET AuthToken = @p0 WHERE Name = @p1", t, Station)
        Return t
    End Function

    ''' <summary>
    ''' Polls every 100 ms until the condition holds or the time runs out. The condition is checked
    ''' once more for the assert, so it must be safe to call repeatedly.
    ''' </summary>
    Public Shared Sub WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 20)
        Dim Until = Date.Now.AddSeconds(Seconds)
        While Not Condition() AndAlso Date.Now < Until
            Thread.Sleep(100)
        End While
        Assert.True(Condition(), "condition not met in time")
    End Sub

    ''' <summary>
    ''' The hosts are closed before SystemManager shuts down, so no new calls arrive during
    ''' shutdown. The database folder is deleted last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each h In mHosts
            h.Close()
        Next
        mSysMgr.Shutdown()
        mSysMgr.WaitForShutdown(5000)
        Directory.Delete(DbFolder, True)
    End Sub

End Class

''' <summary>Callback side of both duplex contracts; keeps what arrives.</summary>
<CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class Events
    Implements ICoreServiceEvents, ICoreUIServiceEvents

    ''' <summary>
    ''' Tests filter the queue with OfType. Enumerating a ConcurrentQueue reads a snapshot, so
    ''' WaitFor can scan it while callbacks are still arriving.
    ''' </summary>
    Public ReadOnly Received As New Concurrent.ConcurrentQueue(Of Object)

    Public Sub placeholder() Implements ICoreServiceEvents.placeholder
    End Sub

    Public Sub RFIDTagRead(Info As RFIDTagReadInfo) Implements ICoreServiceEvents.RFIDTagRead
        Received.Enqueue(Info)
    End Sub

    Public Sub LoadStatusChanged(Status As LoadStatus) Implements ICoreServiceEvents.LoadStatusChanged
        Received.Enqueue(Status)
    End Sub

    Public Sub StationChanged(EventType As StationEventType, StnInfo As StationInfo) Implements ICoreUIServiceEvents.StationChanged
        ' The two arguments are kept as one Tuple so tests can pick out station events by type.
        Received.Enqueue(Tuple.Create(EventType, StnInfo))
    End Sub

    Public Sub ServiceStateChanged(DBStatus As ServiceStatus) Implements ICoreUIServiceEvents.ServiceStateChanged
        Received.Enqueue(DBStatus)
    End Sub

End Class
