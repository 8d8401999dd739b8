' Keeps an in-memory list of StationInfo objects mirrored from the core service's station master
' list, and reports additions, removals, edits and status changes through the StationChanged
' event. ThreadMain retries InitManager every 10 seconds until it succeeds. It then loops on three
' wait handles (resync request, idle check, shutdown) and serves them in that order. Client
' callbacks from RenroVoCoreService run on the raising thread, find stations by name, and request
' a resync when a name is unknown. mStnInfoList is the shared state, guarded by SyncLock on the
' list instance.
#Region "Imports"

Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports System.Timers


#End Region

#Region "StationManager Class"

Public Class StationManager
    Inherits RenleTro.Threading.ThreadManager

#Region "Station Manager Declarations"

    Const MAX_DATAQUEUE_SIZE As Integer = 50000
    ''' <summary>
    ''' CheckForIdleStations subtracts this from the current time. With the 15-second timer, a
    ''' silent station is marked off-line between 45 and about 60 seconds after its last
    ''' transaction.
    ''' </summary>
    Const STATION_IDLE_TIMEOUT As Integer = 45000 ' in milliseconds
    ''' <summary>
    ''' Raised on the manager thread, sometimes while mStnInfoList is locked, and also on client
    ''' callback threads, so handlers can run concurrently.
    ''' </summary>
    Public Event StationChanged As StationChangedDelegate
    Protected mShutdownInProgress As Boolean

#End Region

#Region "Station Manager Variables"

    Protected mInitialized As Boolean = False
    ''' <summary>
    ''' Read and written by both the manager thread and client callback threads; every locked
    ''' section locks on this list object.
    ''' </summary>
    Protected mStnInfoList As List(Of StationInfo) = New List(Of StationInfo)
    ''' <summary>
    ''' A manual-reset event stays set until ThreadMain resets it, so several requests made before
    ''' the thread wakes collapse into one resync.
    ''' </summary>
    Protected mUpdateStationList As System.Threading.ManualResetEvent = New System.Threading.ManualResetEvent(False)
    ''' <summary>
    ''' Set by the timer's Elapsed handler. The idle check itself runs on the manager thread,
    ''' serialized with resyncs.
    ''' </summary>
    Protected mCheckForIdleStationsEvent As New System.Threading.ManualResetEvent(False)
    Protected mCheckForIdleStationsTimer As Timer

#End Region

#Region "Station Manager External Functions"

    Public Sub New()

    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "StationManager"
        End Get
    End Property

    Public ReadOnly Property IsInitialized As Boolean
        Get
            Return mInitialized
        End Get
    End Property

#Region "Call this function to retrieve the list of stations"

    ''' <summary>
    ''' Returns a copy made under the lock, so callers can iterate without locking. The StationInfo
    ''' objects in it are the shared ones, not copies.
    ''' </summary>
    Public Function GetStationList() As List(Of StationInfo)
        Dim StationList As List(Of StationInfo) = New List(Of StationInfo)
        SyncLock mStnInfoList
            StationList.AddRange(mStnInfoList)
        End SyncLock
        Return (StationList)
    End Function


#End Region

#Region "Call this function to perform a resync of the station list"
    ''' <summary>
    ''' Only signals the manager thread; the resync runs later, inside ResetAllStations.
    ''' </summary>
    Public Sub UpdateStationList()
        mUpdateStationList.Set()
    End Sub

#End Region

#End Region

#Region "Station Manager Functions"

    Protected Overrides Sub ThreadMain()

        '#Region "ThreadMain - Wait for the Initialization to complete"
        Dim Exiting As Boolean = False
        ' Exits once initialization succeeds, or when shutdown is signalled during a retry wait.
        Do Until mInitialized Or Exiting

            mInitialized = InitManager()

            ' On failure, waits up to 10 seconds on ShutdownEvent, so a stop request ends the
            ' retries at once. In that case the main loop is skipped, but ShutdownManager still
            ' runs.
            If Not mInitialized Then
                'didn't initialize properly
                If ShutdownEvent.WaitOne(10000, False) Then
                    Exiting = True
                Else
                    'so we don't waste too much processor time
                End If
            End If
        Loop
        '#End Region

        Dim WaitList() As Threading.WaitHandle = {mUpdateStationList, mCheckForIdleStationsEvent, ShutdownEvent}

        ' Resync is checked before the idle check, and both before shutdown, so pending work is
        ' done before a set ShutdownEvent is noticed.
        Do Until Exiting

            If (mUpdateStationList.WaitOne(0, False)) Then
                ' Reset comes before the work, so a Set that arrives while ResetAllStations runs
                ' is kept and causes another pass.
                mUpdateStationList.Reset()

                ResetAllStations()
            ElseIf (mCheckForIdleStationsEvent.WaitOne((0), False)) Then
                mCheckForIdleStationsEvent.Reset()

                CheckForIdleStations()
            Else
                If (ShutdownEvent.WaitOne(0, False)) Then
                    Exiting = True
                    Exit Do
                End If

                ' Blocks with no timeout until any handle is set. The returned index is ignored;
                ' the next pass re-tests each event with a zero timeout, since manual-reset events
                ' stay set.
                Threading.WaitHandle.WaitAny(WaitList)
            End If
        Loop

        ' Also runs when initialization never succeeded; then the timer is still Nothing, which
        ' the ?. call tolerates.
        ShutdownManager()



    End Sub

    ''' <summary>
    ''' Callback handlers and the idle timer are attached only after the station list has loaded. A
    ''' failed load leaves nothing attached, so a retry does not subscribe twice.
    ''' </summary>
    Protected Function InitManager() As Boolean

        Dim ThreadOK As Boolean = False

        AppLogger.LogMsgUncond(LogLevel.Notice, "Starting: StationManager")

        If Not InitializeAllStations() Then
            Return (False)
        Else
            AddHandler RenroVoCoreService.ClientStatusUpdate, AddressOf ClientStatusUpdate
            AddHandler RenroVoCoreService.ClientTransactionReceived, AddressOf ClientTransactionReceived
            AddHandler RenroVoCoreService.ClientConnectionChanged, AddressOf ClientConnectionChanged

            ' Fires every 15000 ms on a timer thread. AutoReset keeps it repeating until
            ' ShutdownManager disposes it.
            mCheckForIdleStationsTimer = New Timers.Timer(15000)
            mCheckForIdleStationsTimer.AutoReset = True
            mCheckForIdleStationsTimer.Enabled = True
            AddHandler mCheckForIdleStationsTimer.Elapsed, AddressOf mCheckForIdleStationsTimer_Elapsed

            Return (True)
        End If

    End Function

    ''' <summary>
    ''' Callbacks are detached and the timer disposed first, so no new events arrive while stations
    ''' are closed and removed.
    ''' </summary>
    Protected Sub ShutdownManager()
        '#Region "Shutdown the manager"

        mShutdownInProgress = True

        RemoveHandler RenroVoCoreService.ClientStatusUpdate, AddressOf ClientStatusUpdate
        RemoveHandler RenroVoCoreService.ClientTransactionReceived, AddressOf ClientTransactionReceived
        RemoveHandler RenroVoCoreService.ClientConnectionChanged, AddressOf ClientConnectionChanged
        mCheckForIdleStationsTimer?.Dispose()

        CloseAllStations()

        RemoveAllStations()

        AppLogger.LogMsgUncond(LogLevel.Notice, "Shutting Down: StationManager")

        '#End Region

    End Sub

    ''' <summary>
    ''' Clears every auth token before loading stations. A failed clear, an empty station list or
    ''' any exception gives False, which makes ThreadMain retry in 10 seconds.
    ''' </summary>
    Protected Function InitializeAllStations() As Boolean

        Dim Result As Boolean = False

        Try
            Result = RenroVoCoreService.ClearAllAuthTokens

            If Result Then
                'Get the station list from the service
                Dim RawStnList As List(Of StationMaster) = Nothing
                RenroVoCoreService.GetStationMasterList(RawStnList)

                ' An empty list counts as failure, so the manager does not leave its init loop
                ' until the service reports at least one station.
                If (RawStnList.Count > 0) Then

                    'Build the station info list from the RawStnList
                    mStnInfoList = New List(Of StationInfo)
                    For Each lStnMaster As StationMaster In RawStnList
                        Dim lStnInfo As New StationInfo(lStnMaster)
                        mStnInfoList.Add(lStnInfo)
                        ' Added is raised once per station, in the order the service returned
                        ' them.
                        RaiseEvent StationChanged(StationEventType.Added, lStnInfo)
                    Next
                    Result = True
                Else
                    Result = False
                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Err, "StationManager.InitializeAllStations - Exception: {0}", ex)
            Result = False
        End Try
        InitializeAllStations = Result

    End Function

    ''' <summary>
    ''' Three passes under the lock: match existing entries by name and refresh changed masters,
    ''' remove entries the service no longer lists, then add unlisted masters. Example: internal {A,
    ''' B}, service returns {B with a new object, C}; B gets Modified, A gets Removed, C gets Added.
    ''' Exceptions are logged and the list keeps whatever passes completed.
    ''' </summary>
    Protected Sub ResetAllStations()
        Try
            SyncLock mStnInfoList
                '#Region "Reset all stations"

                'Go resync our internal list with the Database on the Station Side (Could be Changed)
                Dim StationList As List(Of StationMaster) = Nothing
                RenroVoCoreService.GetStationMasterList(StationList)

                Dim RemovalList As New List(Of StationInfo)
                For Each lstn As StationInfo In mStnInfoList

                    Dim Match As Boolean = False
                    For Each sl As StationMaster In StationList
                        ' Matches by Name only. Fields are copied into the existing StnMaster
                        ' object rather than swapping the reference, and Modified fires whenever
                        ' the object differs, even if every copied value is equal.
                        If sl.Name = lstn.StnMaster.Name Then

                            'see if the Station Master Object Has Changed
                            If sl Is lstn.StnMaster Then
                                'The Station Master Wasn't Replaced
                                'Do Nothing
                            Else
                                'The Stn Master Is a New One
                                lstn.StnMaster.IPAddress = sl.IPAddress
                                lstn.StnMaster.Description = sl.Description
                                lstn.StnMaster.AuthToken = sl.AuthToken
                                lstn.StnMaster.AuthTimestamp = sl.AuthTimestamp
                                lstn.StnMaster.LicenseKey = sl.LicenseKey

                                'Fire off the Stn Master Changed Event
                                RaiseEvent StationChanged(StationEventType.Modified, lstn)
                            End If

                            ' Station Name Match
                            Match = True

                            Exit For

                        End If
                    Next sl
                    If Not Match Then
                        RemovalList.Add(lstn)
                    End If
                Next lstn

                'Go Delete all the bad guys
                For Each lStnInfo As StationInfo In RemovalList
                    ' Removal runs after the scan, because removing from mStnInfoList while
                    ' iterating it with For Each would throw.
                    mStnInfoList.Remove(lStnInfo)
                    RaiseEvent StationChanged(StationEventType.Removed, lStnInfo)
                Next

                ' Runs after removals, so each service master is checked only against surviving
                ' and earlier-added entries. A name appearing twice in the service list is added
                ' once.
                For Each lstn As StationMaster In StationList
                    Dim ExistingStation As Boolean = False
                    For Each ssi As StationInfo In mStnInfoList
                        If lstn.Name = ssi.StnMaster.Name Then
                            ExistingStation = True
                            Exit For
                        End If
                    Next
                    If Not ExistingStation Then
                        Dim lStnInfo = New StationInfo(lstn)
                        mStnInfoList.Add(lStnInfo)
                        RaiseEvent StationChanged(StationEventType.Added, lStnInfo)
                    End If
                Next

                '#End Region
            End SyncLock


        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Err, "StationManager: Exception in ResetAllStations: {0}", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Logs a stop notice per station under the lock. Exceptions are logged, not thrown, so
    ''' ShutdownManager goes on to RemoveAllStations.
    ''' </summary>
    Protected Sub CloseAllStations()
        Try
            SyncLock mStnInfoList
                '#Region "Close all the stations"

                'Close all our open Stn Control links
                For Each lStnInfo As StationInfo In mStnInfoList
                    AppLogger.LogMsg(LogLevel.Notice, "StationManager: Stopping StationControl({0})", lStnInfo.StnMaster.Name)
                Next

                '#End Region
            End SyncLock
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Err, "StationManager: Exception in CloseAllStations: {0}", ex)
        End Try
    End Sub

    Protected Sub RemoveAllStations()
        SyncLock mStnInfoList
            Do Until mStnInfoList.Count = 0
                ' Removed is raised before RemoveAt, so handlers still see the station in the list
                ' while handling its removal.
                RaiseEvent StationChanged(StationEventType.Removed, mStnInfoList.Item(0))
                mStnInfoList.RemoveAt(0)
            Loop
        End SyncLock
    End Sub


    ''' <summary>
    ''' Linear search returning the first entry with an equal name. Returning inside SyncLock still
    ''' releases the lock. Gives Nothing when no match is found or on an exception.
    ''' </summary>
    Protected Function LookupStationByName(ByVal Name As String) As StationInfo
        Try
            SyncLock mStnInfoList
                For Each lStnInfo As StationInfo In mStnInfoList
                    If lStnInfo.StnMaster.Name = Name Then
                        Return (lStnInfo)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Err, "StationManager.LookupStationByName - Exception: {0}", ex)
        End Try
        Return (Nothing)
    End Function

    Protected Function LookupStationByIPAddress(ByVal IPAdrs As String) As StationInfo
        Try

            Try
                ' Normalizes the text through IPAddress so different spellings compare equal to
                ' stored text in canonical form. Example: "0:0:0:0:0:0:0:1" becomes "::1".
                IPAdrs = System.Net.IPAddress.Parse(IPAdrs).ToString
            Catch ex As Exception
                ' Unparsable input becomes the text of IPAddress.None, so it matches only a
                ' station stored with that exact text.
                IPAdrs = System.Net.IPAddress.None.ToString()
            End Try

            SyncLock mStnInfoList
                For Each lStnInfo As StationInfo In mStnInfoList
                    If lStnInfo.StnMaster.IPAddress = IPAdrs Then
                        Return (lStnInfo)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Err, "StationManager.LookupStationByIPAddress - Exception: {0}", ex)
        End Try
        Return (Nothing)
    End Function


    ''' <summary>
    ''' Ignores a null event. Looks the station up by name again and assigns the new status object
    ''' to StnStatus. StatusChanged fires for enabled or running changes and ConnectionStatusChanged
    ''' for on-line changes, so one event can raise both.
    ''' </summary>
    Protected Sub OnStationStatusEvent(ByVal StnStatusEvent As StationStatusEvent)

        If (StnStatusEvent Is Nothing) Then Return

        Try

            'Lookup StationInfo Object by Name
            Dim lStnInfo As StationInfo = LookupStationByName(StnStatusEvent.StnMaster.Name)

            If Not lStnInfo Is Nothing Then
                lStnInfo.StnStatus = StnStatusEvent.NewStatus

                'Log the Staion Status Event
                LogStationStatusEvent(StnStatusEvent)

                'Send the Relavent StationEvents
                If StnStatusEvent.IsEnabledChanged Or StnStatusEvent.IsRunningChanged Then
                    RaiseEvent StationChanged(StationEventType.StatusChanged, lStnInfo)
                End If
                If StnStatusEvent.IsOnLineChanged Then
                    RaiseEvent StationChanged(StationEventType.ConnectionStatusChanged, lStnInfo)
                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Err, "StationManager.OnStationStatusEvent - Exception: {0}", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Example: a station last transmitted at t=0 and the check runs at t=46s; the cutoff is t=1s,
    ''' so the station is idle. Only stations currently on-line are tested.
    ''' </summary>
    Protected Sub CheckForIdleStations()
        Try

            Dim IdleCutoff As Date = Date.Now.AddMilliseconds(-STATION_IDLE_TIMEOUT)


            SyncLock mStnInfoList
                For Each StnInfo As StationInfo In mStnInfoList
                    If StnInfo.IsOnLine Then
                        ' A result of zero or less means the last transaction was at or before the
                        ' cutoff.
                        If StnInfo.LastTxTime.CompareTo(IdleCutoff) <= 0 Then
                            RenroVoCoreService.ClearAuthToken(StnInfo.StnMaster)

                            'Set the Status to Off-Line
                            Dim NewStatus As New StationStatus
                            ' Starts from a copy of the current status and flips only IsOnLine, so
                            ' the resulting event reports just the connection change.
                            NewStatus.Copy(StnInfo.StnStatus)
                            NewStatus.IsOnLine = False
                            ' Runs while mStnInfoList is locked. The chain reaches
                            ' LookupStationByName, which locks the same list again on this thread;
                            ' SyncLock is re-entrant, so this does not block.
                            OnStationStatusUpdate(StnInfo, NewStatus)
                        End If
                    End If
                Next
            End SyncLock

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Err, "StationManager: Exception in ResetAllStations: {0}", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Writes one Notice line per changed flag, so a single event can log up to three lines.
    ''' Running turning false is logged as a fault.
    ''' </summary>
    Protected Sub LogStationStatusEvent(ByVal StnStatusEvent As StationStatusEvent)
        Dim LogMsg As String

        If StnStatusEvent.IsOnLineChanged Then
            If (StnStatusEvent.NewStatus.IsOnLine = True) Then
                LogMsg = String.Format("StationManager: {0} has come On-Line", StnStatusEvent.StnMaster.Name)
            Else
                LogMsg = String.Format("StationManager: {0} has gone Off-Line", StnStatusEvent.StnMaster.Name)
            End If
            AppLogger.LogMsg(LogLevel.Notice, LogMsg)
        End If

        If StnStatusEvent.IsEnabledChanged Then
            If StnStatusEvent.NewStatus.IsEnabled Then
                LogMsg = String.Format("StationManager: {0} has been Enabled", StnStatusEvent.StnMaster.Name)
            Else
                LogMsg = String.Format("StationManager: {0} has been Disabled", StnStatusEvent.StnMaster.Name)
            End If
            AppLogger.LogMsg(LogLevel.Notice, LogMsg)
        End If


        If StnStatusEvent.IsRunningChanged Then
            If StnStatusEvent.NewStatus.IsRunning Then
                LogMsg = String.Format("StationManager: {0} has Resumed Running", StnStatusEvent.StnMaster.Name)
            Else
                LogMsg = String.Format("StationManager: {0} has Faulted", StnStatusEvent.StnMaster.Name)
            End If
            AppLogger.LogMsg(LogLevel.Notice, LogMsg)
        End If

    End Sub


    ''' <summary>
    ''' A null status is ignored. The event is built with the station's current status object as the
    ''' old value before the new values are copied in. OnStationStatusEvent runs only when
    ''' AnyStateChanges reports a difference.
    ''' </summary>
    Protected Sub OnStationStatusUpdate(ByVal StnInfo As StationInfo, ByVal NewStnStatus As StationStatus)

        If NewStnStatus Is Nothing Then Exit Sub

        Dim StnStatusEvent As StationStatusEvent

        StnStatusEvent = New StationStatusEvent(StnInfo.StnMaster, StnInfo.StnStatus, NewStnStatus)
        StnInfo.StnStatus.Copy(NewStnStatus)

        If StnStatusEvent.AnyStateChanges() Then
            OnStationStatusEvent(StnStatusEvent)
        End If

    End Sub

#End Region

#Region "Client Event Management Functions - These Fire off Messages INTO This Service"

#Region "Client Status Update Routines - Talk to the Station Listen Thread through the Station Messages Queue"

    ''' <summary>
    ''' Any status message counts as contact, so IsOnLine is forced True on the caller's status
    ''' object before it is applied. The incoming StnMaster object replaces the stored one.
    ''' </summary>
    Private Sub ClientStatusUpdate(ByVal StnMaster As StationMaster, ByVal StnStatus As StationStatus)
        Dim lStnInfo As StationInfo = LookupStationByName(StnMaster.Name)

        If lStnInfo IsNot Nothing Then
            lStnInfo.StnMaster = StnMaster
            lStnInfo.LogTransaction("Status Update")

            StnStatus.IsOnLine = True
            OnStationStatusUpdate(lStnInfo, StnStatus)
        Else
            'Station Doesn't exist
            mUpdateStationList.Set()
        End If

    End Sub

#End Region

#Region "Client (Generic) Transaction Received"

    ''' <summary>
    ''' Logs the transaction type and adopts the incoming StnMaster object. An unknown name only
    ''' requests a resync; the transaction is not recorded.
    ''' </summary>
    Private Sub ClientTransactionReceived(ByVal StnMaster As StationMaster, ByVal TransactionType As String)
        Dim StnInfo As StationInfo = LookupStationByName(StnMaster.Name)

        If StnInfo IsNot Nothing Then
            StnInfo.LogTransaction(TransactionType)
            StnInfo.StnMaster = StnMaster
        Else
            'Station Doesn't exist
            mUpdateStationList.Set()
        End If
    End Sub

#End Region

#Region "Client Connection Changed"

    ''' <summary>
    ''' ConnectionStatusChanged is raised after every logon or logoff call, without checking whether
    ''' the state actually changed.
    ''' </summary>
    Private Sub ClientConnectionChanged(ByVal StnMaster As StationMaster, ByVal IsLoggedOn As Boolean)
        Dim lStnInfo As StationInfo = LookupStationByName(StnMaster.Name)

        If lStnInfo IsNot Nothing Then

            lStnInfo.StnMaster = StnMaster

            If IsLoggedOn Then
                lStnInfo.StationLoggedOn()
            Else
                lStnInfo.StationLoggedOff()
            End If

            RaiseEvent StationChanged(StationEventType.ConnectionStatusChanged, lStnInfo)
        Else
            mUpdateStationList.Set()
        End If
    End Sub

#End Region

#Region "Station Timeout Event - (See if we've lost touch with any of our stations)"
    ''' <summary>
    ''' Runs on a timer thread and only signals, so the check itself happens on the manager thread.
    ''' </summary>
    Private Sub mCheckForIdleStationsTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        mCheckForIdleStationsEvent.Set()
    End Sub
#End Region

#Region "Client Station Number Change Event"
    ''' <summary>
    ''' Same lookup pattern as the other callbacks: adopts the incoming master, logs a log-on entry
    ''' and raises Modified; an unknown name requests a resync.
    ''' </summary>
    Private Sub ClientStationNumberChange(ByVal StnMaster As StationMaster)
        Dim StnInfo As StationInfo = LookupStationByName(StnMaster.Name)

        If StnInfo IsNot Nothing Then
            StnInfo.StnMaster = StnMaster
            StnInfo.LogTransaction("Station Log On: " & StnMaster.Name)
            RaiseEvent StationChanged(StationEventType.Modified, StnInfo)
        Else
            'Station Doesn't exist
            mUpdateStationList.Set()
        End If
    End Sub
#End Region

#End Region

End Class

#End Region
