' Serves the user-interface clients. It relays station and database-status changes from
' SystemManager to every subscribed duplex client, and forwards station and antenna maintenance
' calls to SystemManager or RenroVoCoreService. The shared constructor attaches the two relay
' handlers once, before the type is first used. Clients join and leave through Subscribe and
' Unsubscribe, which take the callback channel of the current call and change a shared list under
' its lock. Each broadcast walks that list under the lock, collects the clients whose callback
' threw, and removes them only after the walk has ended.
Imports System
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports LogicNP.CryptoLicensing
Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports Westwind.Utilities

Public Class RenroVoCoreUIService
    Implements ICoreUIService

    ''' <summary>
    ''' Runs once per application domain, so the handlers are attached a single time no matter how
    ''' many service instances are created.
    ''' </summary>
    Shared Sub New()
        AddHandler SystemManager.StationChanged, AddressOf StationChange
        AddHandler SystemManager.DatabaseConnectionStateChanged, AddressOf DatabaseConnectionStateChanged
    End Sub

#Region "Transient Callback Clients"
    ''' <summary>
    ''' Shared by all service instances, so every client session sees one list; every read and write
    ''' here locks on the list itself.
    ''' </summary>
    Private Shared mTransientStore As New List(Of ICoreUIServiceEvents)

    ''' <summary>
    ''' Callbacks run one after another while the lock is held, so a Subscribe or Unsubscribe from
    ''' another thread waits until the broadcast ends. Any exception, not only a communication
    ''' failure, marks that client for removal.
    ''' </summary>
    Private Shared Sub StationChange(EventType As StationEventType, StnInfo As StationInfo)
        Dim TransientCleanOutList As New List(Of ICoreUIServiceEvents)

        SyncLock (mTransientStore)
            For Each _service In mTransientStore
                Try
                    _service.StationChanged(EventType, StnInfo)
                Catch cex As CommunicationException
                    TransientCleanOutList.Add(_service)
                    AppLogger.LogMsg(LogLevel.Debug, "CabineTRACKCoreUIService.StationChange - There was a communication problem. " & cex.Message & cex.StackTrace)
                Catch ex As Exception
                    TransientCleanOutList.Add(_service)
                    AppLogger.LogMsg(LogLevel.Error, "CabineTRACKCoreUIService.StationChange - Exception: {0}", ex.ToString)
                End Try
            Next
        End SyncLock
        ' Removal happens after End SyncLock because Unsubscribe changes the list, and doing it
        ' inside the For Each would invalidate the enumerator.
        CleanOutTransientList(TransientCleanOutList)
    End Sub
    ''' <summary>
    ''' Follows the same pattern as StationChange: a client whose ServiceStateChanged callback
    ''' throws is dropped, and the rest still receive the update.
    ''' </summary>
    Private Shared Sub DatabaseConnectionStateChanged(DBStatus As ServiceStatus)
        Dim TransientCleanOutList As New List(Of ICoreUIServiceEvents)

        SyncLock (mTransientStore)
            For Each _service In mTransientStore
                AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreUIService.DatabaseConnectionStateChanged(DBStatus: ServiceName: {0}, State: {1}, DBStatus: {2}", DBStatus.ServiceName, DBStatus.state.ToString, DBStatus.IsOpen.ToString)
                Try
                    _service.ServiceStateChanged(DBStatus)
                Catch cex As CommunicationException
                    TransientCleanOutList.Add(_service)
                    AppLogger.LogMsg(LogLevel.Debug, "CabineTRACKCoreUIService.DatabaseConnectionStateChanged - There was a communication problem: {0} - {1}", cex.Message, cex.StackTrace)
                Catch ex As Exception
                    TransientCleanOutList.Add(_service)
                    AppLogger.LogMsg(LogLevel.Error, "CabineTRACKCoreUIService.DatabaseConnectionStateChanged - Exception: {0}", ex.ToString)
                End Try
            Next
        End SyncLock
        CleanOutTransientList(TransientCleanOutList)
    End Sub
    Public Function GetVersion() As String Implements ICoreUIService.GetVersion
        Return My.Application.Info.Version.ToString
    End Function

    ''' <summary>
    ''' A callback channel exists only for a duplex session, so this must be reached as a service
    ''' operation; the private overload adds the channel to the shared list.
    ''' </summary>
    Public Sub Subscribe() Implements ICoreUIService.Subscribe
        Subscribe(OperationContext.Current.GetCallbackChannel(Of ICoreUIServiceEvents)())
    End Sub

    ''' <summary>
    ''' This call gets its own proxy for the session, so the private Unsubscribe also matches
    ''' entries by SessionId.
    ''' </summary>
    Public Sub Unsubscribe() Implements ICoreUIService.Unsubscribe
        Unsubscribe(OperationContext.Current.GetCallbackChannel(Of ICoreUIServiceEvents)())
    End Sub

    ' System UI Functions
    Public Function GetAllStations() As System.Collections.Generic.List(Of StationInfo) Implements ICoreUIService.GetAllStations
        Return SystemManager.GetAllStations()
    End Function

    Public Function UpdateStationList() As Boolean Implements ICoreUIService.UpdateStationList
        Return SystemManager.UpdateStationList()
    End Function

    Public Function GetServiceStatuses() As System.Collections.Generic.List(Of ServiceStatus) Implements ICoreUIService.GetServiceStatuses
        Return SystemManager.GetDatabaseStatus()
    End Function

    ''' <summary>
    ''' When the lookup reports failure, whatever it left in List is discarded and Nothing is
    ''' returned. Callers must treat Nothing as a failed read, which is different from an empty
    ''' list.
    ''' </summary>
    Public Function GetStationList() As System.Collections.Generic.List(Of StationMaster) Implements ICoreUIService.GetStationList
        Dim List As List(Of StationMaster) = Nothing
        If RenroVoCoreService.GetStationMasterList(List) = False Then
            List = Nothing
        End If
        Return List
    End Function

    Public Function InsertStation(StnMaster As StationMaster) As Boolean Implements ICoreUIService.InsertStation
        Return RenroVoCoreService.InsertStation(StnMaster)
    End Function
    Public Function UpdateStation(StnMaster As StationMaster) As Boolean Implements ICoreUIService.UpdateStation
        Return RenroVoCoreService.UpdateStation(StnMaster)
    End Function


    Public Function DeleteStation(LineNumber As String) As Boolean Implements ICoreUIService.DeleteStation
        Return RenroVoCoreService.DeleteStation(LineNumber)
    End Function
    ''' <summary>
    ''' Uses the same rule as GetStationList: Nothing on failure, otherwise the filled list for the
    ''' given station name.
    ''' </summary>
    Public Function GetAntennaMasterList(StationName As String) As List(Of AntennaMaster) Implements ICoreUIService.GetAntennaMasterList
        Dim List As List(Of AntennaMaster) = Nothing
        If RenroVoCoreService.GetAntennaMasterList(StationName, List) = False Then
            List = Nothing
        End If
        Return List
    End Function

    Public Function UpdateAntennaMaster(AntMstr As AntennaMaster) As Boolean Implements ICoreUIService.UpdateAntennaMaster
        Return RenroVoCoreService.UpdateAntennaMaster(AntMstr)
    End Function

    Public Function InsertAntennaMaster(AntMstr As AntennaMaster) As Boolean Implements ICoreUIService.InsertAntennaMaster
        Return RenroVoCoreService.InsertAntennaMaster(AntMstr)
    End Function

    Public Function DeleteAntennaMaster(StnName As String, AntId As Integer) As Boolean Implements ICoreUIService.DeleteAntennaMaster
        Return RenroVoCoreService.DeleteAntennaMaster(StnName, AntId)
    End Function
#End Region

#Region "Shared Support Functions"
    ''' <summary>
    ''' Null channels are skipped. A channel already in the list is still appended, so one client
    ''' can be held twice and then receives each event twice.
    ''' </summary>
    Private Sub Subscribe(subscriber As ICoreUIServiceEvents)
        SyncLock (mTransientStore)
            If Not subscriber Is Nothing Then
                mTransientStore.Add(subscriber)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' A subscriber that is not in the list gives FindIndex -1, so RemoveAt throws and the Catch
    ''' leaves the list unchanged. An entry ahead of the match that is not an IContextChannel also
    ''' ends in the Catch, through the failed cast. Only the first matching entry is removed.
    ''' </summary>
    Private Shared Sub Unsubscribe(subscriber As ICoreUIServiceEvents)
        SyncLock (mTransientStore)
            Try
                ' On Mono each GetCallbackChannel call gives a new proxy, and a proxy does not equal
                ' itself, so the entry is found by reference or session.
                mTransientStore.RemoveAt(mTransientStore.FindIndex(Function(s) s Is subscriber OrElse
                    CType(s, IContextChannel).SessionId = CType(subscriber, IContextChannel).SessionId))
            Catch ex As Exception
                ' Do Nothing
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Called only after a broadcast loop has released the lock. Each Unsubscribe takes the lock
    ''' again for its entry, and the list is cleared at the end.
    ''' </summary>
    Private Shared Sub CleanOutTransientList(TransientCleanOutList As List(Of ICoreUIServiceEvents))
        If TransientCleanOutList.Count > 0 Then
            For Each _service In TransientCleanOutList
                Try
                    Unsubscribe(_service)
                Catch ex As Exception
                    ' Do Nothing
                End Try
            Next
            TransientCleanOutList.Clear()
        End If
    End Sub

#End Region

End Class
