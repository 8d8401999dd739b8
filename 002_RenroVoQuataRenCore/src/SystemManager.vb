' Runs as a ThreadManager worker thread that, on start, subscribes to database connection events,
' checks the main SQL connection and starts a StationManager, then blocks until shutdown is
' signalled and tears these down in reverse. The station manager and both database status objects
' are Shared, so the Shared accessors and events work without an instance but only reflect
' whichever instance last ran InitManager. Database and station change notifications arrive
' through instance handlers and are re-raised as Shared events. ShutdownManager relies on
' InitManager having created the station manager first.
Option Explicit On
Imports System.Collections.Generic
Imports System.Threading
Imports System.ServiceProcess
Imports System.ServiceModel.Description
Imports System.ServiceModel

Imports RenroVo.QuataRen.TagStructure.DataStructures

Imports RenleTro.QuataRen.Core
Imports RenleTro.Utility

Imports RenleTro.Logger
Imports RenleTro.Threading


Imports System.Data.SqlClient

Public Class SystemManager
    Inherits ThreadManager


    Public Enum RunState
        Startup
        Idle
        Running
        Faulted
        Stopped
    End Enum

    Public Delegate Sub StateChangedDelegate(SysMgr As SystemManager, OldState As RunState, NewState As RunState)
    Public Event StateChanged As StateChangedDelegate
    Public Shared Event DatabaseConnectionStateChanged As ServiceStateChangedDelegate
    Public Shared Event StationChanged As StationChangedDelegate

    Protected Enum SysEventCode
        Initialize
        ReInitialize
        ReaderStartupTimerExpired
        StationLogOn
        StationLogOff
        StartLoad
        StopLoad
        ItemScanned
        TagObserved
        SensorChange
        AntennaAlert
        StopSystem
        StationManagerInitialized
        RFIDStatusChanged
        RFIDConnectionChanged
        DigitalIOConnectionChanged
        HostStatusChanged
        HostIPAddressChanged
        NetworkSettingsChanged
        ReaderSettingsChanged
        ResetFault
    End Enum

    Protected Class SysEvent

        Public ReadOnly Property EventCode As SysEventCode
            Get
                Return mEventCode
            End Get
        End Property

        Public ReadOnly Property Data As Object
            Get
                Return mData
            End Get
        End Property

        Public Sub New(EventCode As SysEventCode, Data As Object)
            mEventCode = EventCode
            mData = Data
        End Sub

        Public Overrides Function ToString() As String
            If mData Is Nothing Then
                Return mEventCode.ToString
            Else
                ' Data is joined to the event code with string concatenation and wrapped in double
                ' quotes; a null Data gives the bare code name.
                Return mEventCode.ToString & ", """ & mData & """"
            End If
        End Function

        Private mEventCode As SysEventCode
        Private mData As Object

    End Class

    Private Class StateChangeRequest

        Sub New(NewState As RunState)
            mNewState = NewState
        End Sub

        Public ReadOnly Property NewState As RunState
            Get
                Return mNewState
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mNewState.ToString
        End Function

        Dim mNewState As RunState

    End Class

    Private Class EventError

        Sub New(Format As String, ParamArray Params() As Object)

            ' The message is formatted once here, so Msg and ToString return the same text on
            ' every call.
            mMsg = String.Format(Format, Params)
        End Sub

        Public ReadOnly Property Msg As String
            Get
                Return mMsg
            End Get
        End Property

        Public Overrides Function ToString() As String

            Return mMsg
        End Function

        Dim mMsg As String

    End Class

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "System Manager"
        End Get
    End Property

    Protected Overrides Sub ThreadMain()
        InitManager()

        ' The wait array holds only the shutdown event, so WaitAny blocks until it is signalled
        ' and the zero-timeout check on the next pass then leaves the loop.
        Dim events() As WaitHandle = {MyBase.ShutdownEvent}
        While True
            If MyBase.ShutdownEvent.WaitOne(0, False) Then Exit While
            WaitHandle.WaitAny(events)
        End While

        ShutdownManager()
    End Sub

    ''' <summary>
    ''' These names must match the service names checked in DBConnectionStateChange and
    ''' GetDatabaseStatus, or the cached status is never updated.
    ''' </summary>
    Private Shared mSqlStatus_RenroVoDB As New ServiceStatus("RenroVo_QuataRen", False, "")
    Private Shared mSqlStatus_CustomerDB As New ServiceStatus("RenroVo_CustomerDataBase", False, "")

    Protected Sub InitManager()
        Try
            AppLogger.LogMsgUncond(LogLevel.Always, "Starting: SystemManager")

            ' Update database status
            AddHandler RenroVoCoreService.DBConnectionStateChange, AddressOf DBConnectionStateChange

            AppLogger.LogMsgUncond(LogLevel.Always, "Checking SQL Connection")
            ' The return value is not used here; registering the handler first means any
            ' DBConnectionStateChange raised during this check reaches DBConnectionStateChange.
            RenroVoCoreService.CheckSQLConnection(GlobalFunctions.GetRenroVoSqlConnectionString())

            ' Start Station Manager
            mStnMgr = New StationManager
            AddHandler mStnMgr.StationChanged, AddressOf mStnMgr_StationChanged
            mStnMgr.Start()
            ' The station list is loaded only after Start, so GetAllStations can return stations
            ' once initialization finishes.
            mStnMgr.UpdateStationList()
        Catch ex As Exception
            ' The exception is logged and swallowed, so ThreadMain still goes on to wait for
            ' shutdown.
            AppLogger.LogMsgUncond(LogLevel.Error, "RenroVo Customer Core.SystemManager.InitManager: Error: {0}", ex.Message & vbNewLine & ex.ToString)
        End Try

    End Sub

    Private Sub DBConnectionStateChange(DBStatus As ServiceStatus)

        ' A status with any other service name updates neither cached status but is still
        ' re-raised to subscribers.
        Select Case DBStatus.ServiceName
            Case "RenroVo_QuataRen"
                mSqlStatus_RenroVoDB.SetState(DBStatus.IsOpen, DBStatus.ErrMsg)
            Case "RenroVo_CustomerDataBase"
                mSqlStatus_CustomerDB.SetState(DBStatus.IsOpen, DBStatus.ErrMsg)
        End Select
        RaiseEvent DatabaseConnectionStateChanged(DBStatus)

    End Sub

    Public Shared Function GetAllStations() As List(Of StationInfo)

        ' Before InitManager has created the station manager, callers get an empty list rather
        ' than Nothing.
        If mStnMgr IsNot Nothing Then
            Return mStnMgr.GetStationList
        End If
        Return New List(Of StationInfo)
    End Function

    Public Shared Function UpdateStationList() As Boolean

        ' Returns False when the station manager does not exist yet, so callers can tell that no
        ' refresh happened.
        If mStnMgr IsNot Nothing Then
            mStnMgr.UpdateStationList()
            Return True
        End If
        Return False
    End Function

    Public Shared Function GetDatabaseStatus() As List(Of ServiceStatus)
        ' The list holds the shared status objects themselves, so assigning IsOpen and state below
        ' changes the cached statuses directly.
        Dim SqlList As New List(Of ServiceStatus)({mSqlStatus_RenroVoDB, mSqlStatus_CustomerDB})

        For Each s In SqlList
            Select Case s.ServiceName
                Case "RenroVo_QuataRen"
                    s.IsOpen = RenroVoCoreService.CheckSQLConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
                    ' The state is set to Open only on success; a failed check leaves it to
                    ' SetState with the existing ErrMsg.
                    If s.IsOpen = True Then
                        s.state = ServiceStatus.ServiceState.Open
                    End If
                    mSqlStatus_RenroVoDB.SetState(s.IsOpen, s.ErrMsg)
                Case "RenroVo_CustomerDataBase"
                    ' The customer database is checked with its own connection string, unlike the
                    ' QuataRen entry above.
                    s.IsOpen = RenroVoCoreService.CheckSQLConnection(GlobalFunctions.GetCustomerSqlConnectionString())
                    If s.IsOpen = True Then
                        s.state = ServiceStatus.ServiceState.Open
                    End If
                    mSqlStatus_CustomerDB.SetState(s.IsOpen, s.ErrMsg)
            End Select
        Next

        ' A new list is returned, but it holds the same shared objects, so callers see later
        ' status changes.
        Return New List(Of ServiceStatus)({mSqlStatus_RenroVoDB, mSqlStatus_CustomerDB})
    End Function

    Protected Sub ShutdownManager()
        AppLogger.LogMsgUncond(LogLevel.Always, "Shutting Down: SystemManager")

        ' Update database status
        RemoveHandler RenroVoCoreService.DBConnectionStateChange, AddressOf DBConnectionStateChange

        ' Unsubscribing before shutdown stops station changes raised during teardown from being
        ' relayed.
        RemoveHandler mStnMgr.StationChanged, AddressOf mStnMgr_StationChanged
        mStnMgr.Shutdown()
        ' Shutdown is requested before the wait, so the wait ends when the station manager's
        ' thread stops.
        mStnMgr.WaitForShutdown(-1)

    End Sub


    ''' <summary>
    ''' Relays each station change to the Shared StationChanged event, so subscribers need no
    ''' SystemManager instance.
    ''' </summary>
    Public Sub mStnMgr_StationChanged(EventType As StationEventType, StnInfo As StationInfo)

        RaiseEvent StationChanged(EventType, StnInfo)
    End Sub
    Protected Shared mStnMgr As StationManager

    Protected Const WakeUpInterval_ms As Integer = 5000

    Private mCurState As RunState = RunState.Startup
    Private mPrevState As RunState = RunState.Startup
    Private mStateChangeReq As StateChangeRequest = Nothing
    Private mEventError As EventError = Nothing
    Private mSysEventQueue As BlockingQueue(Of SysEvent)
End Class 'SystemManager
