' Serves a duplex service that authenticates stations, lists printer stations and pushes RFID tag
' reads and load status changes to subscribed clients. Subscribed client callbacks are kept in one
' shared list, and the shared constructor wires two shared events to handlers that send each event
' to every client in that list. A station must first call AuthenticateStation with its activation
' key; on success it gets a fresh token, which is stored on its station record.
' StationMaster_GetAll then resolves the caller by that token before it returns data. Both request
' methods log their elapsed time together with the client IP.
Imports System.Data.SqlClient
Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Discovery
Imports System.Transactions
Imports RenroVo.QuataRen.TagStructure
Imports LogicNP.CryptoLicensing
Imports RenleTro
Imports RenleTro.DateUtilities
Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports System.Web.Compilation
Imports RenleTro.QuataRen.SQL
Imports Westwind.Utilities

Partial Public Class RenroVoCoreService
    Implements ICoreService

    ''' <summary>
    ''' Callback channels of the subscribed clients, shared by every service instance; each access
    ''' is done under SyncLock on this list.
    ''' </summary>
    Private Shared mTransientStore As New List(Of ICoreServiceEvents)

    Public Shared Event ClientStatusUpdate As ClientStatusUpdatedDelegate
    Public Shared Event ClientTransactionReceived As ClientTransactionReceivedDelegate
    Public Shared Event ClientConnectionChanged As ClientConnectionChangeDelegate
    Public Shared Event DBConnectionStateChange As ServiceStateChangedDelegate
    Public Shared Event RFIDTagRead As RFIDTagReadDelegate
    Public Shared Event LoadStatusChanged As LoadStatusChangedDelegate

    Private Shared mCurRenroVoSqlState As ServiceStatus =
            New ServiceStatus("RenroVo_QuataRen", False, "")
    Private Shared mCurCustomerSqlState As ServiceStatus =
            New ServiceStatus("RenroVo_CustomerDataBase", False, "")

    Protected DefaultDate As DateTime = New Date(1901, 1, 1)

    ''' <summary>
    ''' Runs once before any shared member is used, so every later RaiseEvent of these two events
    ''' reaches the fan-out handlers below.
    ''' </summary>
    Shared Sub New()
        AddHandler RFIDTagRead, AddressOf RFIDTag_Read
        AddHandler LoadStatusChanged, AddressOf LoadStatus_Changed
    End Sub

    ''' <summary>
    ''' Sends the new load status to each subscribed client. A client whose callback throws is
    ''' collected rather than removed inside the loop, because changing a List during For Each
    ''' throws InvalidOperationException.
    ''' </summary>
    Private Shared Sub LoadStatus_Changed(NewLoadStatus As LoadStatus)
        Dim RemoveList As New List(Of ICoreServiceEvents)

        ' Callbacks are made while the lock is held, so one slow client delays the others and also
        ' delays any subscribe or unsubscribe on the same list.
        SyncLock mTransientStore
            For Each curClient As ICoreServiceEvents In mTransientStore
                Try
                    curClient.LoadStatusChanged(NewLoadStatus)
                Catch ex As CommunicationException
                    RemoveList.Add(curClient)
                    AppLogger.LogMsg(LogLevel.Debug,
                                     "RenroVoCoreService.LoadStatus_Changed - There was a communication problem. " & ex.Message & ex.StackTrace)
                Catch ex As Exception
                    RemoveList.Add(curClient)
                    AppLogger.LogMsg(LogLevel.Warning,
                                     "RenroVoCoreService.LoadStatus_Changed - Exception: {0}",
                                     ex.ToString())
                End Try
            Next
        End SyncLock

        ' Failed clients are handed over only after the lock is released.
        CleanOutTransientList(RemoveList)
    End Sub

    ''' <summary>
    ''' Uses the same fan-out and removal pattern as LoadStatus_Changed, but for RFID tag reads.
    ''' </summary>
    Private Shared Sub RFIDTag_Read(ByVal TagInfo As RFIDTagReadInfo)
        AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService.RFIDTag_Read:  TagInfo.EPCData: {0}",
                         TagInfo.EPCData)

        Dim RemoveList As New List(Of ICoreServiceEvents)

        SyncLock mTransientStore
            For Each curClient As ICoreServiceEvents In mTransientStore
                Try
                    curClient.RFIDTagRead(TagInfo)
                Catch ex As CommunicationException
                    RemoveList.Add(curClient)
                    AppLogger.LogMsg(LogLevel.Debug,
                                     "RenroVoCoreUIService.RFIDTag_Read - There was a communication problem. " & ex.Message & ex.StackTrace)
                Catch ex As Exception
                    RemoveList.Add(curClient)
                    AppLogger.LogMsg(LogLevel.Warning,
                                     "RenroVoCoreUIService.RFIDTag_Read - Exception: {0}",
                                     ex.ToString())
                End Try
            Next
        End SyncLock

        CleanOutTransientList(RemoveList)
    End Sub

    ''' <summary>
    ''' Lets other code in the assembly raise the shared event, because RaiseEvent only works inside
    ''' the declaring class.
    ''' </summary>
    Friend Shared Sub OnClientConnectionChanged(ByVal StnMaster As StationMaster, ByVal IsLoggedOn As Boolean)
        RaiseEvent ClientConnectionChanged(StnMaster, IsLoggedOn)
    End Sub

    Public Sub Subscribe() Implements ICoreService.Subscribe
        ' The callback channel is the duplex proxy of the calling client. OperationContext.Current
        ' is only set while a service operation is running.
        Dim CurClientCallback As ICoreServiceEvents = OperationContext.Current.GetCallbackChannel(Of ICoreServiceEvents)

        Subscribe(CurClientCallback)
    End Sub

    Public Sub Unsubscribe() Implements ICoreService.Unsubscribe
        Dim CurClientCallback As ICoreServiceEvents = OperationContext.Current.GetCallbackChannel(Of ICoreServiceEvents)

        Unsubscribe(CurClientCallback)
    End Sub

    Public Function GetVersion() As String Implements ICoreService.GetVersion
        ' Returns the running assembly's version as four dotted parts: major.minor.build.revision.
        Return My.Application.Info.Version.ToString()
    End Function

    Public Function StationMaster_GetAll(AuthToken As String) As StationMasterListResponse Implements ICoreService.StationMaster_GetAll
        Return InternalStationMaster_GetAll(AuthToken)
    End Function

    ''' <summary>
    ''' Shared, so it can run without a service instance. The caller must hold a token issued by
    ''' InternalAuthenticateStation.
    ''' </summary>
    Public Shared Function InternalStationMaster_GetAll(AuthToken As String) As StationMasterListResponse
        Dim ElapsedTime As Stopwatch = Stopwatch.StartNew
        Dim ClientIPStr As String = GetIP()

        ' The reply starts as a failure, so any path that does not set it returns UnknownError.
        Dim Reply As New StationMasterListResponse((ErrorCode.UnknownError), "Unknown Failure")
        Dim CurStnMaster As StationMaster = Nothing
        Dim CurStnMasterList As List(Of StationMaster) = Nothing
        Dim FilteredStnMasterList As List(Of StationMaster) = Nothing

        Using RenroVoSqlConn As New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)
            Dim ErrorMessage As String = ""
            If OpenConnection(RenroVoSqlConn, ErrorMessage) Then
                CurStnMaster = GetStationMasterByAuthToken(RenroVoSqlConn, AuthToken)

                ' A token that matches no station leaves the reply at its initial UnknownError.
                If CurStnMaster Is Nothing Then
                ElseIf CurStnMaster.IsError Then
                    ' This case covers configured Auth Tokens for Instruments, in which the instrument
                    ' is stale because it has been removed from the Stn List.
                    Reply.SetError(CurStnMaster.ErrCode, CurStnMaster.ErrMsg)
                Else
                    If GetStationMasterList(CurStnMasterList) Then
                        If Reply.StnMasterList Is Nothing Then
                            FilteredStnMasterList = New List(Of StationMaster)
                        End If

                        For Each CurStationMaster As StationMaster In CurStnMasterList
                            ' Only printer stations are returned. ToUpper makes the match
                            ' case-insensitive, so "Printer" matches too. Every station is still
                            ' logged.
                            If CurStationMaster.StationType.ToUpper = "PRINTER" Then
                                FilteredStnMasterList.Add(CurStationMaster)
                            End If

                            AppLogger.LogMsg(LogLevel.Debug, "InternalStationMaster_GetAll:  Name: {0};  Stn Type: {1}", CurStationMaster.Name, CurStationMaster.StationType.ToUpper())
                        Next

                        If Not FilteredStnMasterList Is Nothing Then
                            Reply.StnMasterList = FilteredStnMasterList
                        End If

                        ' Success is marked only after the list was fetched. If
                        ' GetStationMasterList returns False, the reply keeps its initial error.
                        Reply.ClearError()
                    End If

                    AppLogger.LogMsg(LogLevel.Debug,
                                     "RenroVoCoreService.InternalStationMaster_GetAll:  Finished;  reply.StnMasterList.Count: {0}",
                                     If(Reply.StnMasterList?.Count, 0).ToString())

                    ' Only a failed list fetch reaches the error branch. For example, the fetch
                    ' fails, the reply is still UnknownError, and it is rewritten as UnableToSql.
                    If Not Reply.IsError Then
                        Reply.ClearError()
                    Else
                        Reply.SetError(ErrorCode.UnableToSql, "Error Retrieving Antenna Master")
                    End If
                End If
            Else
                Reply.SetError(ErrorCode.UnableToSql, "Unable to Connect to Database")
            End If
        End Using

        ' The measured time covers opening the connection and all lookups.
        ElapsedTime.Stop()
        AppLogger.LogMsg(LogLevel.Debug, "InternalStationMaster_GetAll: {0} : {1}ms", ClientIPStr,
                         ElapsedTime.ElapsedMilliseconds.ToString())

        Return Reply
    End Function


    Public Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse Implements ICoreService.AuthenticateStation
        Return InternalAuthenticateStation(ActivationKey)

    End Function

    ''' <summary>
    ''' Checks an activation key against the license stored on the matching station record. On a
    ''' match it issues a new token, saves it with the client IP and time, and announces the station
    ''' as logged on; every other outcome sets an error code.
    ''' </summary>
    Friend Shared Function InternalAuthenticateStation(ActivationKey As String) As CoreAuthResponse
        Dim ElapsedTime As Stopwatch = Stopwatch.StartNew

        Dim ClientIPStr As String = GetIP()
        Dim Reply As CoreAuthResponse = New CoreAuthResponse(ErrorCode.UnknownError, "Unknown Failure")
        Dim CurrentStation As StationMaster
        ' Created outside a Using block, so the Finally below must dispose it even when a lookup
        ' throws.
        Dim RenroVoSqlConn As New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)
        Try
            Dim ErrorMessage As String = ""
            If OpenConnection(RenroVoSqlConn, ErrorMessage) Then
                CurrentStation = GetStationMasterByActivationKey(RenroVoSqlConn, ActivationKey)

                If CurrentStation.IsError Then
                    ' An unconfigured station is reported to the client with the same code as an
                    ' unlicensed one. The key and IP go to the warning log.
                    If CurrentStation.ErrCode = ErrorCode.StnNotConfigured Then
                        Reply.SetError(ErrorCode.StnNotLicensed, "Station Not Licensed")

                        AppLogger.LogMsg(LogLevel.Warning, "Station Not Configured on Core: {0} - {1}", ClientIPStr,
                                         ActivationKey)
                    Else
                        Reply.SetError(CurrentStation.ErrCode, CurrentStation.ErrMsg)
                    End If
                ElseIf String.IsNullOrEmpty(CurrentStation.LicenseKey) Then
                    ' This case covers a Stn that has been configured but not yet authenticated
                    Reply.SetError(ErrorCode.StnNotLicensed, "Station Not Licensed")
                Else
                    ' The license is built from the key stored for the station and validationKey.
                    Dim CurLicense As New CryptoLicense(CurrentStation.LicenseKey, validationKey)

                    ' The key is accepted only if it equals the license's machine code. A station
                    ' sending a key other than the one its license was issued for gets
                    ' ActivationKeyInvalid.
                    If ActivationKey = CurLicense.MachineCodeAsString Then
                        AppLogger.LogMsg(LogLevel.Debug, "AuthenticationKey Matches License! - {0} - {1}",
                                         ClientIPStr, ActivationKey)

                        Reply.ClearError()
                        ' A new GUID is issued on every successful call, replacing any earlier
                        ' token. InternalStationMaster_GetAll later resolves the station by this
                        ' value.
                        Reply.AuthToken = Guid.NewGuid().ToString()
                        Reply.StationType = CurrentStation.StationType

                        'Update the AuthToken
                        CurrentStation.AuthTimestamp = Date.Now
                        CurrentStation.IPAddress = ClientIPStr
                        CurrentStation.AuthToken = Reply.AuthToken

                        ' If saving fails, the reply becomes an error. The connection event then
                        ' reports the station as logged off.
                        If Not UpdateAuthToken(RenroVoSqlConn, CurrentStation) Then
                            Reply.SetError(ErrorCode.UnableToSql, "Failed to Update AuthToken")
                        End If
                    Else
                        AppLogger.LogMsg(LogLevel.Warning, "AuthenticationKey Does NOT Match License! - {0}- {1}",
                                         ClientIPStr, ActivationKey)

                        Reply.SetError(ErrorCode.ActivationKeyInvalid, "Activation Key is Invalid")
                    End If
                End If

                AppLogger.LogMsg(LogLevel.Debug,
                                 "CabineTRACKCoreService.AuthenticateStation -RaiseEvent ClientConnectionChanged - {0}, isError:{1} ",
                                 CurrentStation.Name, CurrentStation.IsError.ToString)
                ' The logged-on flag follows the reply, so a station whose authentication
                ' failed is announced as logged off.
                RaiseEvent ClientConnectionChanged(CurrentStation, Not Reply.IsError)
            Else
                ' Only a failed connection reaches here; no connection event is raised in that
                ' case.
                Reply.SetError(ErrorCode.UnableToSql, "Sql Connection Failed!")
            End If
        Finally
            ' Runs on every exit path, including exceptions from the lookups or from the license
            ' check.
            If RenroVoSqlConn IsNot Nothing Then RenroVoSqlConn.Dispose()
        End Try
        ElapsedTime.Stop()
        AppLogger.LogMsg(LogLevel.Debug, "AuthenticateStation: {0}:{1} - {2}ms", ClientIPStr, ActivationKey,
                         ElapsedTime.ElapsedMilliseconds.ToString())
        ' The reply is returned with its token only when no error was set after the token was
        ' issued.
        Return Reply
    End Function

End Class
