' Keeps a duplex connection to the UI core service alive on a background loop and offers a few
' guarded calls to the rest of the program. ThreadMain tries Subscribe until the client is Opened,
' then polls GetVersion on each idle period. Any failure goes through CloseComm, which drops the
' client and sets mHostChangedEvent, so the next pass builds a fresh CoreUIClient on the same
' callback InstanceContext. The public query methods fall back instead of throwing when the client
' is absent, not Opened, or the call fails.
Imports System
Imports System.Collections.Generic
Imports System.ServiceModel
Imports RenleTro.Threading
Imports RenleTro.Logger
Imports System.Threading


Public Class CoreUIClientControl
    Inherits ThreadManager

    Private mEPName As String = "NetNamedPipe_CoreUIService"
    ''' <summary>
    ''' Interval between GetVersion polls while connected.
    ''' </summary>
    Const CLIENT_IDLE_TIME_MS As Integer = 15000
    Const CONNECT_RETRY_TIME_MS_DEFAULT As Integer = 5000
    Const CONNECT_RETRY_TIME_MS_NOTAUTHORIZED As Integer = 60 * 60 * 1000
    Const CONNECT_RETRY_TIME_MS_INVALIDACTKEY As Integer = 24 * 60 * 60 * 1000 ' once a day

    Private ConnectRetryTime_ms As Integer = CONNECT_RETRY_TIME_MS_DEFAULT
    ''' <summary>
    ''' Signals that mUIComm was closed and must be replaced; it also wakes the WaitAny in
    ''' ThreadMain early.
    ''' </summary>
    Private mHostChangedEvent As New ManualResetEvent(False)
    Private mRetryAuthorizationEvent As ManualResetEvent
    Private mStationStatusEvent As ManualResetEvent

    Private mInstance As InstanceContext
    Private mHostUri As Uri
    Private mUIComm As CoreUIClient
    Private mActivationKey As String
    Private mStation As StationMaster

    Private mLastErrCode As ErrorCode = ErrorCode.Success
    Private mLastErrMsg As String = ""
    Private mStartUpTime As Date

    Private mLastConnectAttempt As DateTime

    Public Delegate Sub ConnectionStatusChangedDelegate(ByVal sender As Object, ByVal IsConnected As Boolean)

    ''' <summary>
    ''' Raised synchronously from ThreadMain, so handlers run on whatever thread executes that loop
    ''' and must marshal to a UI thread themselves.
    ''' </summary>
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Core UI Control"
        End Get
    End Property

    Public Sub New(ByVal EndPointName As String)
        mEPName = EndPointName
        mRetryAuthorizationEvent = New ManualResetEvent(False)
        mStationStatusEvent = New ManualResetEvent(False)
        ' The handler re-raises callbacks as Shared events, so this one InstanceContext serves
        ' every client built later.
        mInstance = New InstanceContext(New CoreUICallbackHandler())
        mUIComm = New CoreUIClient(mInstance, mEPName)
    End Sub

    Protected Sub Connect()

    End Sub

    Public Function GetAllStations() As List(Of StationInfo)
        Try
            If (Me.IsConnected) Then
                Return mUIComm.GetAllStations()
            End If
        Catch ex As Exception
            ' don't log - too much noise.
        End Try
        ' Returns an empty list, never Nothing, when disconnected or when the call throws.
        Return New List(Of StationInfo)
    End Function


    Public ReadOnly Property IsConnected As Boolean
        Get
            Return (Not mUIComm Is Nothing AndAlso mUIComm.State = CommunicationState.Opened)
        End Get
    End Property

    Public Sub UpdateStationList()
        Try
            If (Me.IsConnected) Then
                mUIComm.UpdateStationList()
            End If
        Catch ex As Exception
            ' don't log - too much noise.
        End Try
    End Sub

    Public Function GetServiceStatuses() As List(Of ServiceStatus)
        Try
            If (Me.IsConnected) Then
                Return Me.mUIComm.GetServiceStatuses()
            End If
        Catch ex As Exception
            ' don't log - too much noise.
        End Try
        ' Unlike GetAllStations, this yields Nothing on failure, so callers must check for it.
        Return Nothing
    End Function


    Protected Overrides Sub ThreadMain()
        mStartUpTime = Date.Now
        mLastConnectAttempt = Date.Now.Subtract(New TimeSpan(0, 0, 10))
        Dim EventList As WaitHandle() = New WaitHandle() {mStationStatusEvent,
                                                          mHostChangedEvent,
                                                          Me.ShutdownEvent}
        Dim Shutdown As Boolean = False
        Dim IsSubscried As Boolean = False
        Dim wt As Integer = CONNECT_RETRY_TIME_MS_DEFAULT
        Dim swConnectionup As New Stopwatch()
        ' The stopwatch is started just below, so with a 1 ms threshold the first pass already
        ' tries to Subscribe.
        ConnectRetryTime_ms = 1 ' make sure that when we start, we try to connect right away.
        swConnectionup.Start()
        Do
            Try
                If (Me.ShutdownEvent.WaitOne(100, False)) Then
                    Shutdown = True
                Else

                    ' The connection was closed - create a new client and reconnect
                    If (mHostChangedEvent.WaitOne(0, False)) Then
                        CloseComm()
                        ' Reset must come after CloseComm, which sets this event itself; in the
                        ' other order the event would stay set and the next pass would rebuild the
                        ' client again.
                        mHostChangedEvent.Reset()
                        RaiseEvent ConnectionStatusChanged(Me, False)
                        mUIComm = New CoreUIClient(mInstance, mEPName)
                        swConnectionup = Stopwatch.StartNew()
                    End If

                    If (Not Me.IsConnected) Then
                        ' Reports the drop only once, on the first pass after a subscribed client
                        ' stops being Opened.
                        If (IsSubscried) Then
                            swConnectionup = Stopwatch.StartNew()
                            RaiseEvent ConnectionStatusChanged(Me, False)
                            IsSubscried = False
                            ' Back to the retry wait until connected again.
                            wt = CONNECT_RETRY_TIME_MS_DEFAULT
                        End If
                        ' cause the "retry Connect to wait ConnectRetryTime milliseconds
                        If (swConnectionup.ElapsedMilliseconds > Me.ConnectRetryTime_ms) Then
                            swConnectionup.Reset()
                            ' We are not connected - if  time to retry - do so
                            If (Not Subscribe()) Then
                                swConnectionup = Stopwatch.StartNew()
                            Else
                                IsSubscried = True
                                RaiseEvent ConnectionStatusChanged(Me, True)
                            End If
                        End If
                    Else
                        wt = CLIENT_IDLE_TIME_MS
                    End If
                    ' If the wait timed out, poll the service
                    If (WaitHandle.WaitAny(EventList, wt, False) = WaitHandle.WaitTimeout) Then
                        ' The version call runs only when no event woke the wait. The shutdown
                        ' event in the list ends the wait early.
                        If (Me.IsConnected) Then
                            Try
                                Me.mUIComm.GetVersion()
                            Catch ex As Exception
                                ' On Mono the channel stays Opened after a failed call, so a failed
                                ' poll closes the client as a failed Subscribe does.
                                CloseComm()
                            End Try
                        End If
                    End If

                End If
            Catch ex As Exception
                ' Unexpected exceptions are logged and the loop continues; only the shutdown event
                ' ends it.
                AppLogger.LogMsg(LogLevel.Warning, "StationControl: Exception in ThreadMain: {0}", ex)
            End Try


        Loop Until Shutdown

        ' Unsubscribes and closes whatever client is left once shutdown has been seen.
        CloseComm()

    End Sub

    ''' <summary>
    ''' Returns False rather than throwing; on failure the client is already closed and set to
    ''' Nothing.
    ''' </summary>
    Private Function Subscribe() As Boolean
        Try
            mUIComm.Subscribe()
            Return True
        Catch ex As Exception
            CloseComm()
        End Try
        Return False

    End Function

    Private Sub CloseComm()
        Try
            If (Not mUIComm Is Nothing) Then
                ' Close on a Faulted WCF client throws, so that state goes straight to Abort.
                If (mUIComm.State <> CommunicationState.Faulted) Then
                    If (Me.IsConnected) Then
                        mUIComm.Unsubscribe()
                    End If
                    mUIComm.Close()
                Else
                    mUIComm.Abort()
                End If
            End If


        Catch ex As Exception
            ' On Mono a client whose channel never connected throws from Abort as well.
            Try : mUIComm.Abort() : Catch : End Try
        Finally
            ' Clearing the field makes IsConnected false even if the channel state still read
            ' Opened.
            mUIComm = Nothing
        End Try
        ' Set even when there was no client, so every CloseComm path leads ThreadMain to rebuild.
        mHostChangedEvent.Set()
    End Sub

End Class
