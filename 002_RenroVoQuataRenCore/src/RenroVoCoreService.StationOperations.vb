' Station-facing operations of the core service: authenticating a station by its activation key
' against its stored license, issuing and clearing auth tokens, reporting status, updating a
' station record, reading station activity and antenna settings, and logging observations. Most
' public interface methods forward to a Friend Shared Internal routine, so the same logic can run
' without a service instance. Each routine opens its own pooled SqlConnection and builds a reply
' that starts as NullError "Unknown Failure"; it is cleared only on success. Authentication stores
' a new token on the station record, and the later calls find their station by that token.
' Listeners learn what happened through the ClientConnectionChanged, ClientStatusUpdate and
' ClientTransactionReceived events.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports System.ServiceProcess
Imports RenroVo.QuataRen.TagStructure
Imports LogicNP.CryptoLicensing
Imports Microsoft.VisualBasic.MyServices
Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports RenleTro.QuataRen.Database
Imports Westwind.Utilities

Partial Public Class RenroVoCoreService
    Implements ICoreService

    '------------
    'Constants
    '------------
    Private Const validationKey As String = "AAACgACWjp5b9mfQyBKcYUI/Hn0o5XptCWw8W/gIH3G8NSrJQXn4XNKVIbRJcB0wftkbcrS13/ouCfc9W4BaHMlUNuiWns4LsGFKdo5WBvmQx1Q9i8/jc18eDCfNFSp3Cfus6n7GaDgGDxZWVvJGX4OsSDwfN+aZovOxrZqjJoPQIz9VwwMAAQAB"
    '------------
    'Events
    '------------

    '----------------------------
    'StationMaster Functions
    '----------------------------
    'public
    Friend Shared Function InternalAuthenticateStationDorado(ActivationKey As String) As CoreAuthResponseDorado
        ' The timing covers the whole call, including the database work. It is logged on every
        ' path before the return, even when the connection fails.
        Dim timer As New Stopwatch : timer.Start()                          '"Stopwatch" for performance timing
        Dim ip As String = GetIP()
        ' The default error stays in place if no branch below sets or clears it, so a path that is
        ' not handled never reports success.
        Dim reply As New CoreAuthResponseDorado(ErrorCode.NullError, "Unknown Failure")        'returned object

        Using SQLConn = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)                         'pooled Sql Connections
            If (OpenConnection(SQLConn)) Then
                ' The activation key is used twice: first to find the station record, then below
                ' to check it against the machine code in that record's license.
                Dim StationMaster As StationMaster = GetStationMasterByActivationKey(SQLConn, ActivationKey)
                If (StationMaster.IsError) Then
                    ' A missing record becomes LicenseNotFound and is logged with the caller's IP.
                    ' Any other lookup error is passed back with its own code and message.
                    If (StationMaster.ErrCode = ErrorCode.NoRecords) Then
                        reply.SetError(ErrorCode.LicenseNotFound, "Station Not Licensed")
                        AppLogger.LogMsg(LogLevel.Warning, "Station Not Configured on Core: {0} - {1}", ip, ActivationKey)
                    Else
                        reply.SetError(StationMaster.ErrCode, StationMaster.ErrMsg)
                    End If
                ElseIf (String.IsNullOrEmpty(StationMaster.LicenseKey)) Then
                    ' A record with no license key gives the same LicenseNotFound reply, but no
                    ' warning is logged.
                    reply.SetError(ErrorCode.LicenseNotFound, "Station Not Licensed")
                Else
                    ' The stored license key is read against the validationKey constant, so that
                    ' the machine code the license was issued for can be read back from it.
                    Dim lic = New CryptoLicense(StationMaster.LicenseKey, validationKey)                         'process the license key with the license structure
                    '-------------------------------------------------------------------------------------------------------------------------------
                    'Check Authenticate Key == (InfoKey || LicenseKey)
                    '-------------------------------------------------
                    If (ActivationKey = lic.MachineCodeAsString) Then
                        'AuthenticateKey matched so complete the auth process
                        AppLogger.LogMsg(LogLevel.Debug, "AuthenticationKey Matches License! - {0} - {1}:{2}", ip, ActivationKey, StationMaster.LicenseKey)
                        ' The error is cleared before the token is stored. If UpdateAuthToken then
                        ' fails, the reply is set back to SqlException, and the event below
                        ' reports the station as not connected.
                        reply.ClearError()
                        ' A fresh GUID is made on each successful authentication. Once stored, it
                        ' replaces the station's previous token, so later calls made with the old
                        ' token no longer find this station.
                        reply.AuthToken = Guid.NewGuid.ToString
                        reply.StationType = StationMaster.StationType
                        ' The timestamp and IP are written into the record together with the
                        ' token, in the single UpdateAuthToken call.
                        StationMaster.AuthTimestamp = Date.Now              'updated for inturruption detection
                        StationMaster.IPAddress = ip
                        StationMaster.AuthToken = reply.AuthToken
                        Dim logmsg = String.Empty
                        If (Not UpdateAuthToken(SQLConn, StationMaster)) Then
                            reply.SetError(ErrorCode.SqlException, "Failed to Update AuthToken")
                        End If
                    Else
                        'Authentication failed
                        AppLogger.LogMsg(LogLevel.Warning, "AuthenticationKey Does NOT Match License! - {0}- {1}:{2}", ip, ActivationKey, StationMaster.LicenseKey)
                        ' A license whose machine code differs from the activation key is
                        ' rejected, even though the record was found by that same key.
                        reply.SetError(ErrorCode.InvalidLicenseKeyLength, "Activation Key is Invalid")
                    End If
                End If
                ' This event is raised on every path that opened the connection. Its connected
                ' flag comes from the reply's error state.
                AppLogger.LogMsg(LogLevel.Debug, "CabineTRACKCoreService.AuthenticateStation -RaiseEvent ClientConnectionChanged - {0}, isError:{1} ", StationMaster.Name, StationMaster.IsError.ToString)
                RaiseEvent ClientConnectionChanged(StationMaster, Not reply.IsError)
            Else
                ' On a connection failure no station is known, so no ClientConnectionChanged event
                ' is raised.
                reply.SetError(ErrorCode.SqlException, "Sql Connection Failed!")
            End If
        End Using
        '------------
        'timer
        '------------
        timer.Stop()                                                        'end the timer
        '---------------
        'Log perf time
        '----------------
        AppLogger.LogMsg(LogLevel.Debug, "AuthenticateStation: {0}:{1} - {2}ms", ip, ActivationKey, timer.ElapsedMilliseconds.ToString)
        ' The caller receives AuthToken and StationType only on success. On error the reply
        ' carries just the code and message.
        Return reply
    End Function

    ''' <summary>
    ''' Unsubscribe runs on this instance before the shared routine clears the token, so it happens
    ''' even if the token lookup below finds nothing.
    ''' </summary>
    Public Sub StationLogOff(AuthToken As String) Implements ICoreService.StationLogOff
        Me.Unsubscribe()
        InternalStationLogOff(AuthToken)
    End Sub

    ''' <summary>
    ''' StationLogOff will clear the stations AuthToken
    ''' </summary>
    ''' <param name="AuthToken"></param>
    ''' <remarks></remarks>
    Friend Shared Sub InternalStationLogOff(AuthToken As String)
        ' No reply is returned, so every failure here is either silent or only logged.
        Dim ip = GetIP()
        Dim StationMaster As StationMaster = Nothing
        '-----------------------
        Using SQLConn = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)                         'pooled Sql Connections
            If (OpenConnection(SQLConn)) Then
                StationMaster = GetStationMasterByAuthToken(SQLConn, AuthToken)
                ' A Nothing or error lookup leaves the routine at once. Leaving from inside Using
                ' still disposes the connection, and no event is raised.
                If (StationMaster Is Nothing) Then Exit Sub
                If (StationMaster.IsError) Then
                    Exit Sub
                Else
                    ' The disconnect event is raised even when clearing the token fails. The
                    ' failure is only logged, so listeners see the station as off while its token
                    ' may still be stored.
                    If Not ClearAuthToken(SQLConn, StationMaster) Then
                        AppLogger.LogMsg(LogLevel.Error, "Unable to Clear AuthToken: {0}", StationMaster.ToString)
                    End If
                    RaiseEvent ClientConnectionChanged(StationMaster, False)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Thin public wrapper; the shared routine does the work.
    ''' </summary>
    Public Function SetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus
        Return InternalSetStationStatus(AuthToken, Status)
    End Function

    ''' <summary>
    ''' SetStationStatus()
    ''' </summary>
    ''' <param name="AuthToken"></param>
    ''' <param name="Status"></param>
    ''' <returns></returns>
    Friend Shared Function InternalSetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse
        ' The elapsed time is measured here but, unlike the other routines, it is not logged.
        Dim timer As New Stopwatch : timer.Start()                          '"stopwatch" for performance timing
        Dim ip = GetIP()
        Dim reply As New CoreResponse(ErrorCode.NullError, "Unknown Failure")
        Dim StationMaster As StationMaster

        Using SQLConn = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)                         'pooled Sql Connections
            If (OpenConnection(SQLConn)) Then
                ' A Nothing lookup falls through with the reply still at NullError "Unknown
                ' Failure".
                StationMaster = GetStationMasterByAuthToken(SQLConn, AuthToken)
                If (StationMaster IsNot Nothing) Then
                    If (StationMaster.IsError) Then
                        reply.SetError(StationMaster.ErrCode, StationMaster.ErrMsg)
                    Else
                        '---------------------------- 
                        'We have a StationMaster
                        '----------------------------
                        reply.ClearError()
                        ' The status is not written to the database here. It only reaches the
                        ' listeners of ClientStatusUpdate, together with the station found by the
                        ' token.
                        RaiseEvent ClientStatusUpdate(StationMaster, Status)
                    End If
                End If
            Else
                reply.SetError(ErrorCode.SqlException, "Sql Connection Failed!")
            End If
        End Using
        '------------
        'timer
        '------------
        timer.Stop()                                                        'end the timer
        ' CurrentTime is set after the connection is closed, on every path, so the caller gets the
        ' server time even with an error reply.
        reply.CurrentTime = DateTime.Now
        Return reply
    End Function

    ''' <summary>
    ''' Thin public wrapper; the shared routine does the work.
    ''' </summary>
    Public Function StationMaster_Update(AuthToken As String, _StationMaster As StationMaster) As CoreResponse Implements ICoreService.StationMaster_Update
        Return InternalStationMaster_Update(AuthToken, _StationMaster)
    End Function

    ''' <summary>
    ''' Updates a StationMaster record in the StationMaster table
    ''' within a transaction.
    ''' </summary>
    ''' <param name="AuthToken"></param>
    ''' <param name="_StationMaster"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function InternalStationMaster_Update(AuthToken As String, _StationMaster As StationMaster) As CoreResponse
        ' The token only identifies and authorizes the caller. The row written is the one in
        ' _StationMaster, not the station the token resolves to.
        Dim timer As New Stopwatch : timer.Start()                          '"stopwatch" for performance timing
        Dim ip = GetIP()
        Dim reply As New CoreResponse(ErrorCode.NullError, "Unknown Failure")
        Dim StationMaster As StationMaster = Nothing
        Dim logmsg As String = String.Empty

        '----------------------------
        'Perform the StationMaster_Update
        '--------------------------
        Using SQLConn = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)
            If (OpenConnection(SQLConn)) Then                               'open the sql connection
                ' The command is created before the transaction begins and only joined to it
                ' below. SqlClient rejects running a command on a connection with a pending local
                ' transaction unless the command's Transaction is set.
                Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand  'create a new SQL command

                StationMaster = GetStationMasterByAuthToken(SQLConn, AuthToken)     'retieve the sourcing station from the AuthToken
                If (StationMaster IsNot Nothing) Then
                    If (StationMaster.IsError) Then
                        reply.SetError(StationMaster.ErrCode, StationMaster.ErrMsg)
                    Else
                        ' The event is raised before any write, so listeners hear of the
                        ' transaction even when the update is later rolled back.
                        RaiseEvent ClientTransactionReceived(StationMaster, "StationMaster_Update")       'Indicate a transaction was received

                        ' The transaction is named after the operation. It is committed or rolled
                        ' back in the branches below, and the connection is disposed when Using
                        ' ends.
                        Dim SQLTrans As System.Data.SqlClient.SqlTransaction = SQLConn.BeginTransaction("StationMaster_Update")
                        SQLCmd.Transaction = SQLTrans
                        reply.ClearError()
                        '---------------------
                        'Upsert StationMaster
                        '--------------------
                        AppLogger.LogMsg(LogLevel.Debug, "InternalStationMaster_Update- before 'Upsert AssetMaster': ")
                        ' The write runs through the transaction-bound command. If it fails, the
                        ' text left in logmsg becomes the reply's error message.
                        If _StationMaster_Update(SQLCmd, _StationMaster, logmsg) Then
                            Try
                                SQLTrans.Commit()                                   '- finally commit the Station sync.
                                reply.ClearError()
                            Catch ex As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "InternalStationMaster_Update - SQL Trans Commit Exception: {0}", ex.Message)
                                ' A commit failure is reported as SqlException with the exception
                                ' text. A rollback is then attempted, and if that also throws it
                                ' is only logged, so the original error is what the caller sees.
                                reply.SetError(ErrorCode.SqlException, ex.Message)
                                Try
                                    SQLTrans.Rollback()
                                Catch ex_ As Exception
                                    AppLogger.LogMsg(LogLevel.Warning, "InternalStationMaster_Update - SQL Trans RollBack Exception: {0}", ex_.Message)
                                End Try
                            End Try
                        Else
                            '------------------------------------
                            'The update failed so roll back
                            'the StationMaster changes.
                            '------------------------------------
                            Try
                                AppLogger.LogMsg(LogLevel.Debug, "InternalStationMaster_Update Rolling Back ")
                                ' The error is set before the rollback, so the reply already shows
                                ' the failure even if the rollback throws.
                                reply.SetError(ErrorCode.SqlException, logmsg)
                                SQLTrans.Rollback()                                     '- Rollback sync as there was an error
                            Catch ex As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "InternalStationMaster_Update - SQL Trans RollBack Exception: {0}", ex.Message)
                                Exit Try
                            End Try
                        End If
                    End If
                End If
            Else
                ' As with the other paths, the timing log and the CurrentTime stamp below still
                ' run.
                reply.SetError(ErrorCode.SqlException, "Sql Connection Failed")     'Couldn't Open SQLConn
            End If
        End Using
        '------------------
        'timer
        '----------------- 
        timer.Stop()                                                        'end the timer
        '---------------
        'Log perf time
        '---------------
        AppLogger.LogMsg(LogLevel.Debug, "{0} - InternalStationMaster_Update: {1}:{2} - {3}ms", DateTime.Now.ToString, AuthToken, ip, timer.ElapsedMilliseconds.ToString)
        reply.CurrentTime = DateTime.Now
        Return reply
    End Function

    ''' <summary>
    ''' Unlike its neighbours, this method does its own work instead of forwarding to a shared
    ''' routine.
    ''' </summary>
    Public Function GetStationActivity(AuthToken As String, Station As String) As RFIDTagReadInfoResponse Implements ICoreService.GetStationActivity          'PublicAPI
        '-------------
        'Run it
        '------------
        Dim timer As New Stopwatch : timer.Start()                          '"stopwatch" for performance timing
        Dim ip = GetIP()
        Dim reply As New RFIDTagReadInfoResponse(ErrorCode.NullError, "Unknown Failure")       'Define the Reply Object
        Dim StationMaster As StationMaster = Nothing                        'StationMaster to process this call
        Dim result As Boolean = False                                       'the result of the call

        Using SQLConn = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)                         'pooled Sql Connections
            If (OpenConnection(SQLConn)) Then
                '-----------------
                'Validate the User
                '-----------------
                StationMaster = GetStationMasterByAuthToken(SQLConn, AuthToken)
                If (StationMaster IsNot Nothing) Then
                    If (StationMaster.IsError) Then
                        reply.SetError(StationMaster.ErrCode, StationMaster.ErrMsg)
                    Else
                        '----------------------------
                        'Raise Event: transaction Received
                        '----------------------------
                        RaiseEvent ClientTransactionReceived(StationMaster, "Get GetDriveThruActivity")
                        ' The Station argument names the station whose observations are read. The routine fills
                        ' the reply's existing list, which is why that list's Count can be
                        ' read right after.
                        result = _GetRFIDTagObsvInfoByStation(SQLConn, Station, reply.RFIDTagReadInfoList)
                        ' The log shows the result flag and the row count, which are the two
                        ' values the outcome checks below use.
                        AppLogger.LogMsg(LogLevel.Debug, "After _GetRFIDTagReadInfo:  result={1} - reply.RFIDTagReadInfoList.count: {0} ", reply.RFIDTagReadInfoList.Count.ToString, result.ToString)
                        ' A false result becomes SqlException. Success with an empty list becomes
                        ' NoRecords. For example, true with 3 rows clears the error, and true with
                        ' 0 rows gives NoRecords.
                        If result = False Then
                            reply.SetError(ErrorCode.SqlException, "Error Retrieving RFIDTagReadInfo List")
                        ElseIf reply.RFIDTagReadInfoList.Count < 1 Then
                            reply.SetError(ErrorCode.NoRecords, "No RFIDTagReadInfo Returned")
                        Else
                            reply.ClearError()
                        End If
                    End If
                End If
            Else
                ' The list in the reply stays as it was created, since the read never ran.
                reply.SetError(ErrorCode.SqlException, "Unable to Connect to Database")
            End If
        End Using
        timer.Stop()
        '-----------------
        'Log Perf. Time
        '-----------------
        AppLogger.LogMsg(LogLevel.Debug, "GetStationActivity: {0} : {1}ms", ip, timer.ElapsedMilliseconds.ToString)
        Return reply
    End Function

    ''' <summary>
    ''' Thin public wrapper; the shared routine does the work.
    ''' </summary>
    Public Function GetAntennaMaster(AuthToken As String, AntennaId As Integer) As AntennaMaster Implements ICoreService.GetAntennaMaster          'PublicAPI
        Return InternalGetAntennaMaster(AuthToken, AntennaId)
    End Function

    ''' <summary>
    ''' Returns a AntennaMaster record based on
    ''' station name and antenna id.
    ''' </summary>
    ''' <param name="AuthToken"></param>
    ''' <param name="AntennaId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function InternalGetAntennaMaster(AuthToken As String, AntennaId As Integer) As AntennaMaster
        ' The reply is also the record itself: an AntennaMaster that carries its own error state.
        AppLogger.LogMsg(LogLevel.Debug, "GetAntennaMaster:  Begin:  AntId: {0}", AntennaId.ToString)
        '-------------
        'Run it
        '------------
        Dim timer As New Stopwatch : timer.Start()                          '"stopwatch" for performance timing
        Dim ip = GetIP()
        Dim reply As New AntennaMaster(ErrorCode.NullError, "Unknown Failure")                 'Define the Reply Object
        Dim StationMaster As StationMaster = Nothing                        'StationMaster to process this call
        Dim result As Boolean = False                                       'the result of the call

        Using SQLConn = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString)                         'pooled Sql Connections
            AppLogger.LogMsg(LogLevel.Debug, "GetAntennaMaster:  SQL Connection - Created")
            ' Each stage is logged, so a stall can be traced to creating the connection, opening
            ' it or running the query.
            If (OpenConnection(SQLConn)) Then
                AppLogger.LogMsg(LogLevel.Debug, "GetAntennaMaster:  SQL Connection - Opened")
                '-----------------
                'Validate the User
                '-----------------
                StationMaster = GetStationMasterByAuthToken(SQLConn, AuthToken)
                If (StationMaster IsNot Nothing) Then
                    If (StationMaster.IsError) Then
                        reply.SetError(StationMaster.ErrCode, StationMaster.ErrMsg)
                    Else
                        ' The reply object is replaced by the lookup's result; Nothing (a failed
                        ' query) keeps the "Unknown Failure" default, and NotFound is kept. The
                        ' antenna is searched under the station name found from the token, not
                        ' under a name the caller passes in.
                        reply = If(_AntennaMaster_GetByAnt(StationMaster.Name, AntennaId), reply)
                        If Not reply.IsError Then result = True
                        AppLogger.LogMsg(LogLevel.Debug, "GetAntennaMaster:  Back from 'GetAntennaMaster':  PortalName: {0}; result: {1};  RFID Ant: {2}", reply.PortalName, result.ToString, reply.RFIDAntenna.ToString)
                        If Not reply.IsError Then
                            result = True
                            reply.ClearError()
                        ElseIf reply.ErrCode <> ErrorCode.NotFound Then
                            'An Error was returned from _AntennaMaster_GetByAnt
                            reply.SetError(ErrorCode.SqlException, "Error Retrieving Antenna Master")
                        End If
                    End If
                End If
            Else
                ' The default AntennaMaster is returned with this error, so its fields hold only
                ' their initial values.
                reply.SetError(ErrorCode.SqlException, "Unable to Connect to Database")
            End If
        End Using
        timer.Stop()
        '-----------------
        'Log Perf. Time
        '-----------------
        AppLogger.LogMsg(LogLevel.Debug, "GetPortals: {0} : {1}ms", ip, timer.ElapsedMilliseconds.ToString)
        ' The caller receives either the looked-up record (with NotFound or cleared error) or the
        ' default object carrying the error.
        Return reply
    End Function

    ''' <summary>
    ''' Forwards the token and observation unchanged to the shared routine, following the same
    ''' public-wrapper pattern as the methods above.
    ''' </summary>
    Public Function LogObservation(AuthToken As String, Obs As Observation) As CoreResponse Implements ICoreService.LogObservation
        Return InternalLogObservation(AuthToken, Obs)
    End Function

End Class
