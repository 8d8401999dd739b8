' Keeps the core service's subscriber list, tracks whether each configured SQL database can be
' reached, deletes antenna rows, reads the calling client's address, and hosts a pass-through
' endpoint for reader stations. Every connection opened here goes through OpenConnection.
' OpenConnection maps the connection's database name to one of two shared status objects and
' passes the outcome to SetSqlState. SetSqlState raises DBConnectionStateChange only when the
' open/closed flag flips, so listeners see transitions rather than every attempt. Subscribers
' whose callbacks failed are gathered first and removed later through CleanOutTransientList, which
' takes the list lock once per entry.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Discovery
Imports LogicNP.CryptoLicensing
Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports Westwind.Utilities

Partial Public Class RenroVoCoreService
    Implements ICoreService

#Region "Persistance Management"

#End Region

#Region "Transient Callback Clients"

    ''' <summary>
    ''' Instance method that adds to the shared list under its lock; there is no null check here,
    ''' and a channel added twice is held twice, with Unsubscribe removing only the first match.
    ''' </summary>
    Private Sub Subscribe(subscriber As ICoreServiceEvents)
        SyncLock (mTransientStore)
            mTransientStore.Add(subscriber)
        End SyncLock
    End Sub

    ''' <summary>
    ''' RemoveAt throws for a subscriber that is not listed (index -1), and the Catch leaves the list
    ''' unchanged.
    ''' </summary>
    Private Shared Sub Unsubscribe(subscriber As ICoreServiceEvents)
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
    ''' Must run after any enumeration of the subscriber list has finished, because Unsubscribe
    ''' changes the list and an active For Each over it would then throw. Each entry is removed
    ''' under its own lock, and entries already gone are ignored. The caller's list is emptied at
    ''' the end, so it cannot be processed twice.
    ''' </summary>
    Private Shared Sub CleanOutTransientList(TransientCleanOutList As List(Of ICoreServiceEvents))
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

#Region "StationController Events"
    ' StationController Events

    Public Delegate Sub ClientConnectionChangeDelegate(StnMaster As StationMaster, IsLoggedOn As Boolean)
    Public Delegate Sub ClientStatusUpdatedDelegate(StnMaster As StationMaster, StnStatus As StationStatus)
    Public Delegate Sub ClientTransactionReceivedDelegate(StnMaster As StationMaster, TransactionType As String)

    ' Connection states

#End Region

#Region "StationController Public Functions"
    ''' <summary>
    ''' Opens a connection and closes it at once, only to test that it can be reached. Because it
    ''' goes through OpenConnection, the test also updates the matching shared SQL status and can
    ''' raise DBConnectionStateChange. Any open failure returns False instead of throwing.
    ''' </summary>
    Friend Shared Function CheckSQLConnection(ConnectionStr As String) As Boolean
        Dim retVal As Boolean = False
        Using conn = New SqlClient.SqlConnection(ConnectionStr)
            retVal = OpenConnection(conn)
            conn.Close()
        End Using
        AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService.CheckSQLConnection: ConnStr: {0},  Result: {1} ", ConnectionStr, retVal.ToString())
        Return retVal
    End Function
    ''' <summary>
    ''' ErrMsg is written on every call, even when the open flag does not change, so the status
    ''' always holds the latest message; a success made with the default argument leaves it empty.
    ''' The debug line is written before the update, so it shows the previous IsOpen value.
    ''' </summary>
    Private Shared Sub SetSqlState(Service As ServiceStatus, IsOpen As Boolean, ErrMsg As String)
        Service.ErrMsg = ErrMsg
        AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService.SetSqlState: Name: {0},  State: {1},  IsOpen: {2} ", Service.ServiceName, Service.state.ToString, Service.IsOpen.ToString)

        ' Example: the status is already open and a new connection opens fine, so nothing is
        ' raised; the next failed open flips it to False and raises one event.
        If Service.IsOpen <> IsOpen Then
            Service.IsOpen = IsOpen
            RaiseEvent DBConnectionStateChange(Service)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when Open succeeds and the state then reads Open. Any exception is caught
    ''' and logged, and its message comes back through ErrMsg. The result is then recorded against
    ''' whichever configured database the connection names.
    ''' </summary>
    Friend Shared Function OpenConnection(Conn As System.Data.SqlClient.SqlConnection, Optional ByRef ErrMsg As String = "") As Boolean
        Dim retVal As Boolean = False
        Try
            Conn.Open()
            retVal = (Conn.State = ConnectionState.Open)
        Catch exp As Exception
            retVal = False
            ErrMsg = exp.Message
            AppLogger.LogMsg(LogLevel.Error, "RenroVoCoreService.OpenConnection - Exception: {0}", exp.Message)
        End Try

        ' Matching compares the connection's database name with the two configured data source
        ' settings; a connection to any other database is still opened and returned but updates
        ' neither status.
        Select Case Conn.Database
            Case App.Configuration.SQLRenroVoDataSource
                SetSqlState(mCurRenroVoSqlState, retVal, ErrMsg)
            Case App.Configuration.SQLCustomerDataSource
                SetSqlState(mCurCustomerSqlState, retVal, ErrMsg)
        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Returns True only when exactly one row matches both the station name and the antenna id. No
    ''' match, several matches, a failed open or a command exception all give False.
    ''' </summary>
    Friend Shared Function DeleteAntennaMaster(StationName As String, AntID As Integer) As Boolean
        Using conn = New SqlClient.SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
            If OpenConnection(conn) = True Then
                Try
                    Using sql As New System.Data.SqlClient.SqlCommand("DELETE FROM [AntennaMaster] WHERE [StationName] = @StationName and AntennaId = @AntennaId", conn)
                        sql.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StationName", StationName))
                        sql.Parameters.Add(New System.Data.SqlClient.SqlParameter("@AntennaId", AntID))
                        ' Returning from inside Using still disposes the command and the
                        ' connection, so the close below is reached only after a failed open or a
                        ' caught exception.
                        Return (sql.ExecuteNonQuery = 1)
                    End Using
                Catch ex As Exception
                    AppLogger.LogMsg(LogLevel.Error, "RenroVoCoreService.DeleteAntennaMaster - Exception: {0}", ex.Message)
                End Try
            End If
            ' The state check skips Close when OpenConnection failed and the connection never
            ' opened.
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            Return False
        End Using
    End Function
#End Region

#Region "StationController Private Subs/Functions"
    Friend Shared Function GetIP() As String
        ' OperationContext.Current exists only while a WCF operation is running, so this must be
        ' called from inside a service call.
        ' Mono's netTcp carries no remote-endpoint property; the address is then left empty.
        Dim Prop As Object = Nothing
        OperationContext.Current.IncomingMessageProperties.TryGetValue(RemoteEndpointMessageProperty.Name, Prop)
        ' TryCast with ?. turns a missing or differently typed property into Nothing, which If
        ' then replaces with an empty string.
        Return If(TryCast(Prop, RemoteEndpointMessageProperty)?.Address, "")
    End Function

#End Region

End Class
''' <summary>
''' Thin endpoint for reader stations. Every call forwards to the shared Internal functions of
''' RenroVoCoreService, which check the token.
''' </summary>
Public Class RenroVoCoreServiceEmbedded
    Implements ICoreServiceEmbedded
    ''' <summary>
    ''' Reports the version from the host assembly's metadata; no token is needed.
    ''' </summary>
    Public Function GetVersion() As String Implements ICoreServiceEmbedded.GetVersion
        Return My.Application.Info.Version.ToString
    End Function

    Public Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse Implements ICoreServiceEmbedded.AuthenticateStation
        Return RenroVoCoreService.InternalAuthenticateStation(ActivationKey)
    End Function

    Public Function AuthenticateStationDorado(ActivationKey As String) As CoreAuthResponseDorado Implements ICoreServiceEmbedded.AuthenticateStationDorado
        Return RenroVoCoreService.InternalAuthenticateStationDorado(ActivationKey)
    End Function
    Public Sub StationLogOff(AuthToken As String) Implements ICoreServiceEmbedded.StationLogOff
        RenroVoCoreService.InternalStationLogOff(AuthToken)
    End Sub

    Public Function SetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse Implements ICoreServiceEmbedded.SetStationStatus
        Return RenroVoCoreService.InternalSetStationStatus(AuthToken, Status)
    End Function

    Public Function GetAntennaMaster(AuthToken As String, AntennaId As Integer) As AntennaMaster Implements ICoreServiceEmbedded.GetAntennaMaster
        Return RenroVoCoreService.InternalGetAntennaMaster(AuthToken, AntennaId)
    End Function

    Public Function LogObservation(AuthToken As String, Obs As Observation) As CoreResponse Implements ICoreServiceEmbedded.LogObservation
        Return RenroVoCoreService.InternalLogObservation(AuthToken, Obs)
    End Function

    Public Function AssetMaster_Upsert(AuthToken As String, _Asset As Asset) As CoreResponse Implements ICoreServiceEmbedded.AssetMaster_Upsert
        Return RenroVoCoreService.InternalAssetMaster_Upsert(AuthToken, _Asset)
    End Function

    Public Function AssetMaster_GetByAssetId(AuthToken As String, AssetId As String) As Asset Implements ICoreServiceEmbedded.AssetMaster_GetByAssetId
        Return RenroVoCoreService.InternalAssetMaster_GetByAssetId(AuthToken, AssetId)
    End Function

    Public Function AssetMaster_GetByStatus(AuthToken As String, Status As String) As AssetListResp Implements ICoreServiceEmbedded.AssetMaster_GetByStatus
        Return RenroVoCoreService.InternalAssetMaster_GetByStatus(AuthToken, Status)
    End Function

    Public Function AssetMaster_GetByLoadDate(AuthToken As String, LoadDate As Date) As AssetListResp Implements ICoreServiceEmbedded.AssetMaster_GetByLoadDate
        Return RenroVoCoreService.InternalAssetMaster_GetByLoadDate(AuthToken, LoadDate)
    End Function
End Class
