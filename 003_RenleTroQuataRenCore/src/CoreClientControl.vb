' Keeps a station connected and signed in to a Core service over a WCF channel that has a callback
' handler, and forwards tag observations to it. LogObservation puts observations in a bounded
' in-memory queue. The worker in ThreadMain sends them while signed in; otherwise it moves them to
' an on-disk TagObservationStore, and once the link is back it sends those stored items before
' newer queued ones. The same thread rebuilds the channel whenever mCoreChangedEvent is set by
' Restart, CloseComm or a failed sign-in, and signs in again after a delay picked from the last
' error code. Asset calls run on the caller's thread, lock the shared client, and re-authenticate
' once on NotAuthorized.
Imports System.ServiceModel
Imports System.Text
Imports System.Threading
Imports RenroVo.QuataRen.TagStructure
Imports RenleTro._GS1
Imports RenleTro.Logger
Imports RenleTro.Logger.AppLogger
Imports RenleTro.Threading
Imports RenleTro.Utility
''' <summary>
''' Runs its connection loop as the ThreadMain of ThreadManager, which supplies ShutdownEvent.
''' Restart, SetStationStatus and LogObservation reach the worker through events and the queue. The
''' asset and version calls use the shared client directly on the caller's thread, under a lock on
''' that client.
''' </summary>
Public Class CoreClientControl
    Inherits ThreadManager
    ''' <summary>
    ''' Raised from the worker thread after each timed sign-in attempt, and from Authenticate when
    ''' the error code differs from the previous one, so handlers can be called twice for one
    ''' attempt.
    ''' </summary>
    Public Delegate Sub AuthenticationChangedDelegate(sender As Object, AuthRsp As CoreAuthResponse)
    ''' <summary>
    ''' Raised with False when the channel is rebuilt or a live connection drops, and with True only
    ''' after sign-in and Subscribe both succeed.
    ''' </summary>
    Public Delegate Sub ConnectionStatusChangedDelegate(sender As Object, IsConnected As Boolean)
    Public Event AuthenticationChanged As AuthenticationChangedDelegate
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
    ''' <summary>
    ''' Capacity of the in-memory observation queue. When it holds this many entries, LogObservation
    ''' refuses new ones instead of waiting.
    ''' </summary>
    Private Const TAGQUEUE_MAXSIZE As Integer = 1000

    ''' <summary>
    ''' Wait used by the loop once connected. If it passes with nothing signalled, the station
    ''' status is sent again.
    ''' </summary>
    Private Const CLIENT_IDLE_TIME_MS As Integer = 15000
    Private Const CONNECT_RETRY_TIME_MS_DEFAULT As Integer = 5000
    Private Const CONNECT_RETRY_TIME_MS_NOTAUTHORIZED As Integer = 60000
    ''' <summary>
    ''' Back-off times between sign-in attempts: 5000 ms by default, 60000 ms (one minute) after
    ''' NotAuthorized, and 1440000 ms (24 minutes) after InvalidActivationKey.
    ''' </summary>
    Private Const CONNECT_RETRY_TIME_MS_INVALIDACTKEY As Integer = 1440000

    ''' <summary>
    ''' The delay the worker waits before the next sign-in. ThreadMain sets it from the last sign-in
    ''' error code.
    ''' </summary>
    Dim ConnectRetryTime_ms As Integer = CONNECT_RETRY_TIME_MS_DEFAULT
    Dim mEPName As String = "netTcp_CoreMain"
    Dim mRemoteUri As String
    Dim mCoreClient As CoreClient
    Dim mInstance As InstanceContext
    Dim mActivationKey As String
    ''' <summary>
    ''' Starting with a response object means Authenticate can read ErrCode before the first
    ''' sign-in. Authenticate replaces it, so mAuthLock, not the response, guards it.
    ''' </summary>
    Dim mAuthResp As CoreAuthResponse = New CoreAuthResponse(ErrorCode.Unknown, "")
    Dim mAuthLock As Object = New Object()
    ''' <summary>
    ''' Session token from the last sign-in, passed on every service call. CloseComm clears it, and
    ''' each Authenticate overwrites it.
    ''' </summary>
    Dim mAuthToken As String
    Dim mAntennas As String


    Dim mLastErrCode As ErrorCode = ErrorCode.Success
    Dim mLastErrMsg As String = ""
    Dim mStartUpTime As Date
    Dim mLastConnectAttempt As Date
    Dim mStationStatus As StationStatus = New StationStatus()

    ''' <summary>
    ''' mCoreChangedEvent asks the worker to tear down and rebuild the client. mStationStatusEvent
    ''' asks it to push mStationStatus. All three events are manual-reset, so only the worker's
    ''' explicit Reset clears them.
    ''' </summary>
    Dim mCoreChangedEvent As ManualResetEvent = New ManualResetEvent(False)
    Dim mRetryAuthorizationEvent As ManualResetEvent = New ManualResetEvent(False)
    Dim mStationStatusEvent As ManualResetEvent = New ManualResetEvent(False)

    ''' <summary>
    ''' Disk-backed backlog in the Data folder. It holds observations that could not be sent
    ''' straight away, and ThreadMain drains it before the in-memory queue.
    ''' </summary>
    Dim mTagObservationStore As TagObservationStore

    Dim mTagObsQueue As BlockingQueue(Of Observation)
    Dim mLocalDbPath As String

    ''' <summary>
    ''' Builds the activation key sent to AuthenticateStation by Base64-encoding the UTF-8 bytes of
    ''' the serial number. If encoding throws, it logs the error and returns Nothing, and that
    ''' Nothing is then sent as the key.
    ''' </summary>
    Private Function CreateActivationKeyFromSerialNumber(SerialNumber As String) As String
        Dim _ActKey As String = Nothing
        Try
            _ActKey = Convert.ToBase64String(Encoding.UTF8.GetBytes(SerialNumber))
        Catch ex As Exception
            LogMsg(LogLevel.Eror, "Failed to Encrypt SerialNumber: {0}-{1}", SerialNumber, ex.Message)
        End Try
        Return _ActKey
    End Function

    ''' <summary>
    ''' Returns the CommonApplicationData folder with the company and product names appended, each
    ''' with file-name-illegal characters replaced by "_". The Static local caches the result, so
    ''' the path is built once per process.
    ''' </summary>
    Public Shared Function GetCommonAppDataPath() As String
        Static _CommonAppData As String = Nothing
        If (_CommonAppData Is Nothing) Then
            _CommonAppData = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
            _CommonAppData = System.IO.Path.Combine(_CommonAppData, Misc.RemoveIllegalCharsInFileName(My.Application.Info.CompanyName, "_"))
            _CommonAppData = System.IO.Path.Combine(_CommonAppData, Misc.RemoveIllegalCharsInFileName(My.Application.Info.ProductName, "_"))
        End If
        Return _CommonAppData

    End Function

    ''' <summary>
    ''' Shared setup for both constructors. It creates the callback context, the bounded queue and
    ''' the Data folder with its store. It rethrows, so a failure here makes the constructor fail.
    ''' </summary>
    Private Sub Init(EndPointName As String, SerialNumber As String)
        Try
            LogMsg(LogLevel.Diag, "CoreClientControl.Init - Start")
            mActivationKey = CreateActivationKeyFromSerialNumber(SerialNumber)
            mEPName = EndPointName
            mInstance = New InstanceContext(New CoreCallbackHandler)
            mTagObsQueue = New BlockingQueue(Of Observation)(TAGQUEUE_MAXSIZE)
            ' The Data folder is created on demand so that TagObservationStore is always given an
            ' existing directory.
            mLocalDbPath = System.IO.Path.GetFullPath(System.IO.Path.Combine(GetCommonAppDataPath(), "Data"))
            If (IO.Directory.Exists(mLocalDbPath) = False) Then
                IO.Directory.CreateDirectory(mLocalDbPath)
            End If
            mTagObservationStore = New TagObservationStore(mLocalDbPath)
            LogMsg(LogLevel.Diag, "CoreClientControl.Init - End")
        Catch ex As Exception
            LogMsg(LogLevel.Eror, "Error in CoreClientControl.Init:  error: {0}", ex.Message & ControlChars.CrLf & ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the client from the configured endpoint name alone. mRemoteUri stays Nothing, so
    ''' later rebuilds through NewCoreClient also use only the endpoint name.
    ''' </summary>
    Public Sub New(EndPointName As String, SerialNumber As String)
        MyBase.New()
        Init(EndPointName, SerialNumber)
        LogMsg(LogLevel.Diag, "CoreClientControl.New(EndPointName As String, SerialNumber As String)  mEPName", mEPName.ToString)
        mCoreClient = New CoreClient(mInstance, mEPName)
    End Sub

    Public Sub New(EndPointName As String, RemoteUri As String, SerialNumber As String)
        MyBase.New()
        Init(EndPointName, SerialNumber)
        mRemoteUri = RemoteUri
        ' With a non-blank RemoteUri the client targets that address in place of the one in the
        ' endpoint configuration.
        mCoreClient = NewCoreClient()
    End Sub

    ''' <summary>
    ''' Chooses the client constructor. A blank or whitespace mRemoteUri keeps the configured
    ''' address, and any other value overrides it. ThreadMain calls this every time it rebuilds the
    ''' channel.
    ''' </summary>
    Private Function NewCoreClient() As CoreClient
        If String.IsNullOrWhiteSpace(mRemoteUri) Then
            Return New CoreClient(mInstance, mEPName)
        Else
            Return New CoreClient(mInstance, mEPName, mRemoteUri)
        End If
    End Function

    ''' <summary>
    ''' Only stores the new settings and signals the worker. The running client is left alone until
    ''' the worker's next pass closes it and builds a new one from these values.
    ''' </summary>
    Public Sub Restart(EndPointName As String, RemoteUri As String, SerialNumber As String)
        mEPName = EndPointName
        mRemoteUri = RemoteUri
        mActivationKey = CreateActivationKeyFromSerialNumber(SerialNumber)
        mCoreChangedEvent.Set()
    End Sub

    ''' <summary>
    ''' True only when a client exists, its channel is Opened and the last sign-in response was not
    ''' an error. After CloseComm it is False, because the client is Nothing.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return mCoreClient IsNot Nothing AndAlso (mCoreClient.State = CommunicationState.Opened) AndAlso IsAuthorized()
        End Get
    End Property

    Public ReadOnly Property UpTime As TimeSpan
        Get
            Return Date.Now - mStartUpTime
        End Get
    End Property

    Public ReadOnly Property LastErrorCode As ErrorCode
        Get
            Return mLastErrCode
        End Get
    End Property

    Public ReadOnly Property LastErrorMessage As String
        Get
            Return mLastErrMsg
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Core Client Ctrl"
        End Get
    End Property

    ''' <summary>
    ''' Returns the server version while connected, or a fixed message otherwise. If the call
    ''' throws, it closes the channel, which also asks the worker to rebuild it.
    ''' </summary>
    Public Function GetVersion() As String
        Dim versionStr As String = String.Empty
        Try
            If IsConnected Then
                SyncLock mCoreClient
                    versionStr = mCoreClient.GetVersion
                End SyncLock
            Else
                versionStr = "Station is not Connected or Authorized to Core"
            End If
        Catch ex As Exception
            versionStr = "Error Getting Version."
            CloseComm()
        End Try
        Return versionStr
    End Function

    ''' <summary>
    ''' Non-blocking hand-off to the worker. It queues a clone rather than the caller's object. A
    ''' False result means the queue already holds TAGQUEUE_MAXSIZE items and the observation was
    ''' dropped.
    ''' </summary>
    Public Function LogObservation(Obs As Observation) As Boolean

        If (mTagObsQueue.IsFull = False) Then
            LogMsg(LogLevel.Diag, "CoreClientControl.LogObservation - mTagObsQueue.Enqueue(Obs.Clone()")
            mTagObsQueue.Enqueue(Obs.Clone)
            Return True
        Else
            LogMsgUncond(LogLevel.Diag, "CoreClientControl.LogObservation:  TagObsQueue is FULL! - " & mTagObsQueue.Count.ToString)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same pattern as the other asset calls: on NotAuthorized it signs in once and repeats the
    ''' call with the new token. An exception closes the channel and leaves Reply Nothing, which
    ''' becomes a ServerFault reply. This call records the outcome through SetLastError.
    ''' </summary>
    Public Function AssetMaster_Upsert(_Asset As Asset, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If IsConnected Then
                SyncLock mCoreClient
                    Reply = mCoreClient.AssetMaster_Upsert(mAuthToken, _Asset)
                    If Reply.ErrCode = ErrorCode.NotAuthorized Then
                        If Authenticate() Then
                            Reply = mCoreClient.AssetMaster_Upsert(mAuthToken, _Asset)
                        End If
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, "Station is not Connected or Authorized to Core")
            End If
        Catch ex As Exception
            CloseComm()
            LogMsg(LogLevel.Eror, "Exception in CoreClientControl.AssetMaster_Upsert:  Error: {0}", ex.Message & ControlChars.CrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New CoreResponse(ErrorCode.ServerFault, "Unable to Connect to Server")
        End If
        SetLastError(Reply)
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Same re-authenticate-once pattern as AssetMaster_Upsert, but the result is not copied into
    ''' LastErrorCode or LastErrorMessage.
    ''' </summary>
    Public Function AssetMaster_GetByAssetId(AssetId As String, ByRef Reply As Asset) As Boolean
        Reply = Nothing
        Try
            If IsConnected Then
                SyncLock mCoreClient
                    Reply = mCoreClient.AssetMaster_GetByAssetId(mAuthToken, AssetId)
                    If Reply.ErrCode = ErrorCode.NotAuthorized Then
                        If Authenticate() Then
                            Reply = mCoreClient.AssetMaster_GetByAssetId(mAuthToken, AssetId)
                        End If
                    End If
                End SyncLock
            Else
                Reply = New Asset(ErrorCode.NotAuthorized, "Station is not Connected or Authorized to Core")
            End If
        Catch ex As Exception
            CloseComm()
            LogMsg(LogLevel.Eror, "Exception in CoreClientControl.AssetMaster_GetByAssetId  Error: {0}", ex.Message & ControlChars.CrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New Asset(ErrorCode.ServerFault, "Unable to Connect to Server")
        End If
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Fetches assets by status, with the same connection check, single retry after sign-in and
    ''' ServerFault fallback as the other asset calls.
    ''' </summary>
    Public Function AssetMaster_GetByStatus(Status As String, ByRef Reply As AssetListResp) As Boolean
        Reply = Nothing
        Try
            If IsConnected Then
                SyncLock mCoreClient
                    Reply = mCoreClient.AssetMaster_GetByStatus(mAuthToken, Status)
                    If Reply.ErrCode = ErrorCode.NotAuthorized Then
                        If Authenticate() Then
                            Reply = mCoreClient.AssetMaster_GetByStatus(mAuthToken, Status)
                        End If
                    End If
                End SyncLock
            Else
                Reply = New AssetListResp(ErrorCode.NotAuthorized, "Station is not Connected or Authorized to Core")
            End If
        Catch ex As Exception
            CloseComm()
            LogMsg(LogLevel.Eror, "Exception in CoreClientControl.AssetMaster_GetByStatus  Error: {0}", ex.Message & ControlChars.CrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New AssetListResp(ErrorCode.ServerFault, "Unable to Connect to Server")
        End If
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Fetches assets by load date, following the same pattern. On failure Reply holds an error
    ''' list response rather than Nothing.
    ''' </summary>
    Public Function AssetMaster_GetByLoadDate(LoadDate As Date, ByRef Reply As AssetListResp) As Boolean
        Reply = Nothing
        Try
            If IsConnected Then
                SyncLock mCoreClient
                    Reply = mCoreClient.AssetMaster_GetByLoadDate(mAuthToken, LoadDate)
                    If Reply.ErrCode = ErrorCode.NotAuthorized Then
                        If Authenticate() Then
                            Reply = mCoreClient.AssetMaster_GetByLoadDate(mAuthToken, LoadDate)
                        End If
                    End If
                End SyncLock
            Else
                Reply = New AssetListResp(ErrorCode.NotAuthorized, "Station is not Connected or Authorized to Core")
            End If
        Catch ex As Exception
            CloseComm()
            LogMsg(LogLevel.Eror, "Exception in CoreClientControl.AssetMaster_GetByLoadDate  Error: {0}", ex.Message & ControlChars.CrLf & ex.ToString)
        End Try

        If (Reply Is Nothing) Then
            Reply = New AssetListResp(ErrorCode.ServerFault, "Unable to Connect to Server")
        End If
        Return Not Reply.IsError
    End Function

    ''' <summary>
    ''' Sends the observation straight away on the caller's thread, bypassing both the queue and the
    ''' on-disk store, so nothing is kept for a later retry if it fails.
    ''' </summary>
    Public Function LogDeactivate(obs As Observation, ByRef reply As CoreResponse) As Boolean
        Return SendObservation(obs, reply)
    End Function

    ''' <summary>
    ''' Records the flags and signals the worker, which sends them on its next connected pass. The
    ''' fields are also resent on every idle timeout.
    ''' </summary>
    Public Sub SetStationStatus(IsEnabled As Boolean, IsRunning As Boolean)
        mStationStatus.IsEnabled = IsEnabled
        mStationStatus.IsRunning = IsRunning
        mStationStatusEvent.Set()
    End Sub

    ''' <summary>
    ''' The worker loop. Each pass checks for shutdown, rebuilds the channel if asked, then either
    ''' tries to sign in (while disconnected) or sends the backlog and queued observations (while
    ''' connected). It then sleeps until an event fires or timeoutMS passes.
    ''' </summary>
    Protected Overrides Sub ThreadMain()
        mStartUpTime = Date.Now
        mLastConnectAttempt = Date.Now.Subtract(New TimeSpan(0, 0, 10))
        ' The store is opened on the worker thread before any observation can be appended or read.
        mTagObservationStore.Open()
        Dim _TagsSent As Integer
        ' Any of these handles ends the wait early. ShutdownEvent is among them, so a stop request
        ' is seen within one pass.
        Dim WaitHandles As WaitHandle() = New WaitHandle() {mStationStatusEvent, mTagObsQueue.WaitDequeue, mRetryAuthorizationEvent, mCoreChangedEvent, ShutdownEvent}
        Dim ShutDown As Boolean = False
        Dim _Connected As Boolean = False
        ' While not connected the loop wakes at least every 5 s. Each connected pass sets it to
        ' 15 s, and a drop sets it back to 5 s.
        Dim timeoutMS As Integer = CONNECT_RETRY_TIME_MS_DEFAULT
        Dim ConnectStopWatch As Stopwatch = New Stopwatch()
        ' A 1 ms retry delay makes the first sign-in happen on the first pass instead of after a
        ' back-off.
        Me.ConnectRetryTime_ms = 1
        ConnectStopWatch.Start()
        LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - Start")

        While (ShutDown = False)
            Try
                _TagsSent = 0

                If (ShutdownEvent.WaitOne(10)) Then
                    ShutDown = True
                    If Not mTagObsQueue.IsEmpty Then
                        ' On shutdown every queued observation is written to the store so that it
                        ' survives the restart. StoreTagQueue with the current count moves the
                        ' whole queue.
                        StoreTagQueue(mTagObsQueue.Count)
                    End If
                Else
                    ' Restart and failed calls signal this event. The channel is closed and
                    ' rebuilt from mEPName and mRemoteUri, and the stopwatch restarts, so the next
                    ' sign-in waits ConnectRetryTime_ms.
                    If (mCoreChangedEvent.WaitOne(0)) Then
                        ' CloseComm sets the event again, so the reset must follow it.
                        CloseComm()
                        mCoreChangedEvent.Reset()
                        RaiseEvent ConnectionStatusChanged(Me, False)
                        mCoreClient = NewCoreClient()
                        ConnectStopWatch = Stopwatch.StartNew()
                    End If

                    If (IsConnected = False) Then
                        LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - If (Not IsConnected)")
                        ' _Connected remembers the previous pass, so the disconnect event and the
                        ' switch back to the 5 s wait happen once per drop, not on every pass.
                        If (_Connected) Then
                            ConnectStopWatch = Stopwatch.StartNew()
                            RaiseEvent ConnectionStatusChanged(Me, False)
                            _Connected = False
                            timeoutMS = CONNECT_RETRY_TIME_MS_DEFAULT
                        End If

                        ' Example: after NotAuthorized the delay is 60000 ms, so the next attempt
                        ' waits until the stopwatch passes one minute. Reset stops the stopwatch,
                        ' and each failure path below starts it again from zero.
                        If ConnectStopWatch.ElapsedMilliseconds > ConnectRetryTime_ms Then
                            ConnectStopWatch.Reset()
                            ' The lock keeps caller-thread asset calls from using the client while
                            ' the sign-in replaces mAuthResp and mAuthToken.
                            SyncLock mCoreClient

                                LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - Before Authenticate()")
                                Authenticate()
                            End SyncLock

                            If (mAuthResp Is Nothing) Then
                                LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - Not Authenticate - ConnectStopWatch  StartNew")
                                ConnectStopWatch = Stopwatch.StartNew()
                            Else
                                LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - Authenticated - RaiseEvent AuthenticationChanged")

                                RaiseEvent AuthenticationChanged(Me, mAuthResp)

                                If (mAuthResp.IsError) Then
                                    Select Case mAuthResp.ErrCode
                                        Case ErrorCode.NotAuthorized
                                            LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - ERROR - Station Not Licensed")
                                            ' A station that is not licensed is asked again only
                                            ' once a minute.
                                            ConnectRetryTime_ms = CONNECT_RETRY_TIME_MS_NOTAUTHORIZED

                                        Case ErrorCode.InvalidActivationKey
                                            LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - ERROR - Invalid Activation Key")
                                            ConnectRetryTime_ms = CONNECT_RETRY_TIME_MS_INVALIDACTKEY

                                        Case ErrorCode.DatabaseError
                                            LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - ERROR - Issue Connecting to Database")
                                            ConnectRetryTime_ms = CONNECT_RETRY_TIME_MS_DEFAULT

                                        Case ErrorCode.ServerFault
                                            LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - ERROR - Unknown Issue")
                                            ConnectRetryTime_ms = CONNECT_RETRY_TIME_MS_DEFAULT

                                        ' InvalidStationNumber and other codes keep whatever delay
                                        ' was set before. For example, after a NotAuthorized it
                                        ' stays at 60000 ms.
                                        Case ErrorCode.InvalidStationNumber
                                        Case Else
                                    End Select
                                    ConnectStopWatch = Stopwatch.StartNew()
                                Else
                                    If Not Subscribe() Then
                                        ConnectStopWatch = Stopwatch.StartNew()
                                        LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - Subscribe Failed")
                                    Else
                                        _Connected = True
                                        LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - Subscribe OK")
                                        ' Setting the status event makes the first connected pass
                                        ' push the current station status at once.
                                        mStationStatusEvent.Set()
                                        LogMsg(LogLevel.Diag, "CoreClientControl.ThreadMain - mAuthResp.IsError =False    - RaiseEvent ConnectionStatusChanged")

                                        RaiseEvent ConnectionStatusChanged(Me, True)
                                    End If
                                End If
                            End If
                        End If

                        If (mTagObsQueue.IsEmpty = False) Then
                            LogMsg(LogLevel.Diag, "CoreClientControl.TreadMain - Before  mTagObservationStore.Append(mTagObsQueue.Dequeue()")
                            ' While offline, up to 26 queued items per pass are moved to disk, so
                            ' the 1000-entry queue does not fill during a long outage.
                            StoreTagQueue(25)
                        End If

                    Else
                        If (mStationStatusEvent.WaitOne(0)) Then
                            mStationStatusEvent.Reset()
                            Me.HandleSetStationStatus()
                        End If

                        If (mTagObservationStore.IsEmpty = False) Then
                            ' Queued items are appended behind the stored ones first, so the
                            ' backlog is sent in arrival order before newer data.
                            StoreTagQueue(25)

                            Dim _Id As Integer = 0

                            Dim _Obs As Observation = Nothing
                            Dim _Reply As CoreResponse = Nothing

                            ' At most 26 stored items are tried per pass. An item is deleted only
                            ' after a non-error reply; otherwise it stays and is tried again
                            ' later.
                            While (mTagObservationStore.IsEmpty = False AndAlso _TagsSent <= 25)
                                _TagsSent += 1
                                If (mTagObservationStore.GetOldest(_Id, _Obs)) Then
                                    SendObservation(_Obs, _Reply)
                                    If Not _Reply Is Nothing AndAlso Not _Reply.IsError Then
                                        mTagObservationStore.DeleteTagObservation(_Id)
                                    End If
                                End If
                            End While
                        End If

                        If mTagObservationStore.IsEmpty Then
                            _TagsSent = 0
                            ' Runs only when the backlog is empty. It peeks and dequeues only
                            ' after a non-error reply, so an item that fails stays at the head and
                            ' is retried, up to 26 attempts per pass.
                            While (mTagObsQueue.IsEmpty = False AndAlso _TagsSent <= 25)
                                _TagsSent += 1
                                Dim _Reply As CoreResponse = Nothing
                                SendObservation(mTagObsQueue.Peek, _Reply)
                                If Not _Reply Is Nothing AndAlso Not _Reply.IsError Then
                                    mTagObsQueue.Dequeue()
                                End If
                            End While

                        End If
                        timeoutMS = CLIENT_IDLE_TIME_MS
                    End If

                    ' Only a timeout with a live connection re-sends the station status, so the
                    ' server gets it at least every idle period.
                    If (WaitHandle.WaitAny(WaitHandles, timeoutMS) = WaitHandle.WaitTimeout) Then
                        If IsConnected Then
                            Me.HandleSetStationStatus()
                        End If
                    End If
                End If
            Catch ex As Exception
                LogMsg(LogLevel.Warn, "CoreClientControl: Exception in ThreadMain: {0}", ex)
            End Try
        End While

        CloseComm()

    End Sub

    ''' <summary>
    ''' Moves items from the memory queue to the store, stopping when the queue is empty or after
    ''' MaxTransactions + 1 items, since the check uses &lt;=. For example, with 25 at most 26 items
    ''' move. Returns the number moved.
    ''' </summary>
    Private Function StoreTagQueue(MaxTransactions As Integer) As Integer
        Dim Count As Integer = 0

        While mTagObsQueue.IsEmpty = False AndAlso Count <= MaxTransactions
            Count += 1
            mTagObservationStore.Append(mTagObsQueue.Dequeue)
        End While
        Return Count
    End Function

    ''' <summary>
    ''' Sends one observation under the client lock. On NotAuthorized it signs in and sends once
    ''' more. When not connected it returns a NotAuthorized reply, and it turns any missing reply
    ''' into ServerFault. The result is recorded through SetLastError, and the return value is True
    ''' only for a non-error reply.
    ''' </summary>
    Private Function SendObservation(Obs As Observation, ByRef reply As CoreResponse) As Boolean
        reply = Nothing

        Try
            If IsConnected Then
                SyncLock mCoreClient

                    Try
                        reply = mCoreClient.LogObservation(mAuthToken, Obs)

                    Catch ex As Exception
                        LogMsg(LogLevel.Warn, "CoreClientControl: Exception in SendObservation: {0}", ex)
                    End Try

                    If reply.ErrCode = ErrorCode.NotAuthorized Then
                        If Authenticate() Then
                            Try
                                reply = mCoreClient.LogObservation(mAuthToken, Obs)

                            Catch ex As Exception
                                LogMsg(LogLevel.Warn, "CoreClientControl: Exception In SendObservation: {0}", ex)
                            End Try
                        End If
                    End If
                End SyncLock
            Else
                LogMsg(LogLevel.Warn, "Station Is Not Connected Or Authorized To Core")
                reply = New CoreResponse(ErrorCode.NotAuthorized, "Station is not Connected or Authorized to Core")
            End If
        Catch ex As Exception
            ' Closing here also signals mCoreChangedEvent, so the worker rebuilds the channel on
            ' its next pass.
            CloseComm()
        End Try

        If (reply Is Nothing) Then
            reply = New CoreResponse(ErrorCode.ServerFault, "Unable to Connect to Server")
        End If
        SetLastError(reply)
        Return Not reply.IsError

    End Function

    ''' <summary>
    ''' Reads the last sign-in response under mAuthLock, the same lock Authenticate holds while it
    ''' replaces that response.
    ''' </summary>
    Private Function IsAuthorized() As Boolean
        SyncLock mAuthLock
            Return mAuthResp IsNot Nothing AndAlso Not mAuthResp.IsError
        End SyncLock
    End Function

    ''' <summary>
    ''' Accepts any CoreMessage, so sign-in, asset and observation replies all feed LastErrorCode
    ''' and LastErrorMessage.
    ''' </summary>
    Private Sub SetLastError(Msg As CoreMessage)

        mLastErrCode = Msg.ErrCode
        mLastErrMsg = Msg.ErrMsg
    End Sub

    ''' <summary>
    ''' Registers for server callbacks after a successful sign-in. On failure it closes the channel,
    ''' which also queues a rebuild, and returns False so ThreadMain restarts its retry timer.
    ''' </summary>
    Private Function Subscribe() As Boolean
        Try
            mCoreClient.Subscribe()
            Return True
        Catch ex As Exception
            CloseComm()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Logs off only while still connected, then closes a healthy channel or aborts a faulted one.
    ''' Either way it leaves no client and no token, and it signals the worker to build a new
    ''' client.
    ''' </summary>
    Private Sub CloseComm()
        Try
            If mCoreClient IsNot Nothing Then
                If mCoreClient.State <> CommunicationState.Faulted Then
                    If IsConnected Then

                        mCoreClient.StationLogOff(mAuthToken)
                    End If
                    mCoreClient.Close()
                Else
                    mCoreClient.Abort()
                End If
            End If
        Catch ex As Exception
            ' If logoff or Close throws, Abort still releases the channel. On Mono a client whose
            ' channel never connected tries to connect again in Abort, and that throws too.
            Try : mCoreClient.Abort() : Catch : End Try
        Finally
            ' After this the client is always Nothing, and the token is cleared below, until a new
            ' client is built. mCoreChangedEvent asks the thread to build it.
            mCoreClient = Nothing
        End Try
        mAuthToken = Nothing
        mCoreChangedEvent.Set()
    End Sub

    ''' <summary>
    ''' Calls AuthenticateStation with the activation key, stores the response and token, and
    ''' returns True only for a non-error response. AuthenticationChanged fires only when the error
    ''' code differs from the previous one; for example, two NoResponse results in a row raise it
    ''' once.
    ''' </summary>
    Private Function Authenticate() As Boolean
        Dim res As Boolean = False
        Try
            Dim _PrevErrCode = mAuthResp.ErrCode
            SyncLock mAuthLock
                LogMsg(LogLevel.Diag, "CoreClientControl.Authenticate - Endpong: {0} ", mCoreClient.Endpoint.Address.ToString)

                Try
                    ' If the call throws, the sign-in has failed with NoResponse and the thread
                    ' rebuilds the client.
                    mAuthResp = mCoreClient.AuthenticateStation(mActivationKey)
                Catch ex As Exception
                    LogMsg(LogLevel.Diag, "CoreClientControl.Authenticate - Failed to Authenticate Station: {0} ", ex)
                    mAuthResp = New CoreAuthResponse(ErrorCode.NoResponse, ex.Message)
                    mCoreChangedEvent.Set()
                End Try
                res = (Not mAuthResp.IsError)
                mAuthToken = mAuthResp.AuthToken
                If (_PrevErrCode <> mAuthResp.ErrCode) Then
                    RaiseEvent AuthenticationChanged(Me, mAuthResp)
                End If
                SetLastError(mAuthResp)
                LogMsg(LogLevel.Diag, "CoreClientControl.Authenticate - mAuthResp.IsError: {0}    authMsg: {1}", mAuthResp.IsError.ToString, mAuthResp.ErrMsg)
            End SyncLock

        Catch ex As Exception
            ' Reached when the sign-in cannot even start, for example when there is no client
            ' because CloseComm has run. The error is recorded as NoResponse and a rebuild is
            ' requested.
            mLastErrCode = ErrorCode.NoResponse
            mLastErrMsg = ex.Message
            mCoreChangedEvent.Set()
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Pushes mStationStatus with the current token. On NotAuthorized it signs in and sends once
    ''' more, ignoring the second reply. On an exception it only signals mCoreChangedEvent, leaving
    ''' the worker's next pass to close and rebuild the channel.
    ''' </summary>
    Private Sub HandleSetStationStatus()
        Try
            If IsAuthorized Then
                Dim reply As CoreResponse = mCoreClient.SetStationStatus(mAuthToken, mStationStatus)

                If (reply.ErrCode = ErrorCode.NotAuthorized) Then
                    If Authenticate() Then
                        mCoreClient.SetStationStatus(mAuthToken, mStationStatus)
                    End If
                End If
            End If
        Catch ex As Exception
            LogMsg(LogLevel.Eror, "CoreClientControl.HandleSetStationStatus - Handle Error Closing Comm")
            mCoreChangedEvent.Set()
        End Try
    End Sub
End Class
