' Logs tag observations and reads or writes asset master records in SQL Server for workstation
' calls. Each ICoreService method shown here only forwards to a shared Friend counterpart, which
' does the work. Each counterpart opens its own connection, resolves the calling station from the
' auth token, and stops early if no usable station master comes back. Writes run in a single named
' transaction that is committed only if every step reported success. Responses start as
' UnknownFailure, are cleared only on success, and always leave stamped with CurrentTime.
Imports System.Data.SqlClient
Imports Westwind.Utilities
Imports RenleTro.Logger
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Discovery
Imports LogicNP.CryptoLicensing
Imports System.Runtime
Imports RenroVo.QuataRen.TagStructure
Imports RenleTro.QuataRen.Core
Imports System.ServiceProcess

Partial Public Class RenroVoCoreService
    Implements ICoreService


#Region " ICoreService Implementation - RenroVo Workstation to Service Interface "

#Region " Observation "


    ''' <summary>
    ''' Logs one observation and keeps the asset master in step with it. The EPC is decoded and the
    ''' asset is looked up before the transaction starts. Inside the transaction, the observation
    ''' row is inserted and then the asset is either updated or created. A load status change is
    ''' announced only after the commit succeeds.
    ''' </summary>
    Friend Shared Function InternalLogObservation(ByVal AuthToken As String, ByVal Obs As Observation) As RenleTro.QuataRen.Core.CoreResponse

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim _ourIP As String = GetIP()

        ' Paths that end without setting an error keep this default, so a Nothing station master
        ' is reported as UnknownFailure.
        Dim Response As New RenleTro.QuataRen.Core.CoreResponse(ErrorCode.UnknownFailure, "Unknown Failure")
        Dim _StationMaster As StationMaster = Nothing
        ' Carries success through the insert, the asset write and the commit; if it is False when
        ' the commit is reached, the rollback branch runs instead.
        Dim bDone As Boolean = True
        Dim sSQLReason As String = String.Empty
        ' Receives the lookup's return value, which reports whether the query ran; whether a row
        ' exists shows up in _Asset's error state, tested at the update and insert branches.
        Dim bExisting As Boolean = False
        ' Holds a pending load status change so that the event can wait until the transaction has
        ' committed.
        Dim NewLoadStatus As LoadStatus = Nothing

        Using cn As New SqlClient.SqlConnection(GetRenroVoSqlConnectionString)
            Dim ErrorMessage As String = ""

            ' When the connection cannot be opened, the Else branch near the end reports
            ' DatabaseError "Sql Connection Failed", and no transaction is ever started.
            If OpenConnection(cn, ErrorMessage) Then
                Dim cmd As SqlCommand = cn.CreateCommand

                ' Get Station Master By Auth Token
                _StationMaster = GetStationMasterByAuthToken(cn, AuthToken)
                ' Early exits before BeginTransaction need no rollback, because nothing has been
                ' written yet.
                If _StationMaster Is Nothing Then
                    GoTo Cleanup
                End If
                ' Check for error in Station Master
                If _StationMaster.IsError Then
                    Response.SetError(_StationMaster.ErrCode, _StationMaster.ErrMsg)
                    GoTo Cleanup
                End If

                ' Raise Event up Stack
                RaiseEvent ClientTransactionReceived(_StationMaster, "Observation")

                ' Get Master Asset from Observed Tag
                Dim _Asset As Asset = Nothing
                ' When the EPC cannot be converted, TagStruct stays Nothing. The observation is still
                ' logged, but no asset is read or written.
                Dim TagStruct As QuataRen96 = QuataRen96.TryConvertTagHexToQuataRen96(Obs.EPCData)
                If TagStruct IsNot Nothing Then
                    ' The asset lookup runs on the bare connection before the transaction exists,
                    ' so it reads committed data and takes no part in the later rollback.
                    bExisting = _Asset_GetByAssetId(cn, TagStruct.HN, _Asset, sSQLReason)
                End If


                ' Start Transaction
                Dim SqlTrans As SqlTransaction = cn.BeginTransaction("LogObservation")
                ' SqlClient rejects commands on a connection that has a pending local transaction
                ' unless the command is enlisted, so every write goes through this cmd.
                cmd.Transaction = SqlTrans

                ' Set Station Name in Observation
                Obs.StationName = _StationMaster.Name

                ' Insert Observation
                If bDone Then
                    ' Clears the initial UnknownFailure; any later failure sets a DatabaseError
                    ' again before the method returns.
                    Response.ClearError()
                    AppLogger.LogMsg(LogLevel.Trace, "Log Observation- before 'Insert Log Observation': ")
                    bDone = _ObservationLog_Insert(cmd, Obs, sSQLReason)
                Else
                    Response.SetError(ErrorCode.DatabaseError, sSQLReason)
                End If


                ' Update Asset Master if we have one
                If bDone AndAlso TagStruct IsNot Nothing Then

                    ' The update path runs only for an asset that was found without error, and it
                    ' stamps LastSeen, the location and Status "Reprinted" whatever the
                    ' observation type is.
                    If bExisting AndAlso _Asset IsNot Nothing AndAlso Not _Asset.IsError Then

                        With _Asset
                            ' Update Last Seen Prop
                            .LastSeenStation = _StationMaster.Name
                            .LastSeen = Now
                            ' Location is the plant number decoded from the tag, written as text.
                            .Location = TagStruct.PlantNum.ToString
                            .TagType = TagStruct.Tag_Type
                            .Status = "Reprinted"
                            .TimeStamp = Now

                            ' Update Load Status 
                            ' Attach Asset to Load if Appropriate
                            Dim Status As New LoadStatus(_Asset.AssetId, _Asset.LoadStatus)
                            ' Only two transitions exist: Ready plus a MasterCylinder observation
                            ' becomes "In Process", and "In Process" plus LoadLoggedOff becomes
                            ' "Loaded". Any other pair leaves LoadStatus and NewLoadStatus
                            ' untouched. For example, an asset at "Ready" seen by a MasterCylinder
                            ' observation is saved as "In Process", and once the commit succeeds
                            ' LoadStatusChanged carries "In Process".
                            If _Asset.LoadStatus = "Ready" And Obs.ObsType = Observation.ObservationType.MasterCylinder Then
                                .LoadStatus = "In Process"
                                ' Copied after the assignment above, so the event carries the new
                                ' status rather than the old one.
                                Status.LoadStatus = _Asset.LoadStatus
                                ' The event is raised only after the commit below, so listeners
                                ' do not hear of a status that is rolled back.
                                NewLoadStatus = Status
                            ElseIf _Asset.LoadStatus = "In Process" And Obs.ObsType = Observation.ObservationType.LoadLoggedOff Then
                                .LoadStatus = "Loaded"
                                Status.LoadStatus = _Asset.LoadStatus
                                NewLoadStatus = Status
                            End If
                        End With

                        ' Update Asset Master
                        bDone = _Asset_Update(cmd, _Asset, sSQLReason)
                    ElseIf _Asset IsNot Nothing AndAlso _Asset.IsError AndAlso _Asset.ErrCode = ErrorCode.NotFound Then
                        ' New Tag has been inserted, ie need to enter a new Asset Master Record
                        ' Add this Asset
                        Dim _NewAsset As New Asset()

                        With _NewAsset
                            ' The raw EPC and serialized TID are copied from the observation as
                            ' they were received.
                            .RFIDEPC = Obs.EPCData
                            .RFIDTID = Obs.SerializedTID
                            ' The enclosing branch already requires TagStruct, so this test always
                            ' passes.
                            If TagStruct IsNot Nothing Then
                                .TagFilterValue = TagStruct.FilterValue
                                .TagType = TagStruct.Tag_Type
                                .AssetId = TagStruct.HN
                            End If

                            ' If Tag Printed AssetCreateDate is when tag was made
                            If Obs.ObsType = Observation.ObservationType.TagVerificationPrinted Then
                                .CreateDate = Now
                            End If

                            ' Update Last Seen Prop
                            .HN = TagStruct.HN
                            .LastSeenStation = _StationMaster.Name
                            .LastSeen = Now
                            .Location = TagStruct.PlantNum.ToString
                            ' Every remaining text field is set to an empty string rather than
                            ' left unset.
                            .Description = ""
                            .Notes = ""
                            .Status = ""
                            .LoadNumber = ""
                            .LoadStatus = ""
                            .TimeStamp = Now
                            .Field1Name = ""
                            .Field1Value = ""
                            .Field2Name = ""
                            .Field2Value = ""
                        End With

                        ' Add New Asset
                        bDone = _Asset_Insert(cmd, _NewAsset, sSQLReason)

                    End If

                End If


                'Commit Transaction if Necessary
                If bDone Then

                    Try
                        ' On success the response is cleared, a load status change is announced
                        ' and the method jumps past the rollback branch.
                        sqlTrans.Commit()
                        Response.ClearError()
                        If NewLoadStatus IsNot Nothing Then RaiseEvent LoadStatusChanged(NewLoadStatus)
                        GoTo Cleanup
                    Catch ex As Exception
                        AppLogger.LogMsg(LogLevel.Debug, "LogObservation - SQL Trans Commit Exception: {0}", ex.Message)
                        Response.SetError(ErrorCode.DatabaseError, ex.Message)
                        Try
                            bDone = False
                            sqlTrans.Rollback()
                        Catch ex2 As Exception
                            AppLogger.LogMsg(LogLevel.Debug, "LogObservation - SQL Trans RollBack Exception: {0}", ex2.Message)
                        End Try
                        GoTo Cleanup
                    End Try

                Else

                    Try
                        ' Rollback Transaction
                        AppLogger.LogMsg(LogLevel.Trace, "LogObservation Rolling Back ")
                        ' The error is set before Rollback is called, so the response still
                        ' reports DatabaseError if the rollback itself throws.
                        Response.SetError(ErrorCode.DatabaseError, sSQLReason)
                        sqlTrans.Rollback()
                        GoTo Cleanup
                    Catch ex As Exception
                        AppLogger.LogMsg(LogLevel.Debug, "LogObservation - SQL Trans RollBack Exception: {0}", ex.Message)
                        GoTo Cleanup
                    End Try


                End If

            Else
                Response.SetError(ErrorCode.DatabaseError, "Sql Connection Failed")
                GoTo Cleanup
            End If

Cleanup:
            ' Every path jumps here while still inside the Using block, so the connection is
            ' closed before it is disposed.
            If cn.State = ConnectionState.Open Then cn.Close()

        End Using

        ' Stop Timing this function
        sw.Stop()
        ' Timing is logged on every path, including failures, with the auth token and the service
        ' IP.
        AppLogger.LogMsg(LogLevel.Trace, "{0} - Log Observation Record: {1}:{2} - {3}ms", DateTime.Now.ToString, AuthToken, _ourIP, sw.ElapsedMilliseconds.ToString)

        'Return the CoreResponse to caller 
        Response.CurrentTime = DateTime.Now()
        Return Response

    End Function


#End Region

#Region " Asset Master "

    ' Asset Master Update Function
    Public Function AssetMaster_Upsert(ByVal AuthToken As String, ByVal _Asset As Asset) As CoreResponse Implements ICoreService.AssetMaster_Upsert
        Return InternalAssetMaster_Upsert(AuthToken, _Asset)
    End Function


    ' Asset Master Update Function
    Friend Shared Function InternalAssetMaster_Upsert(ByVal AuthToken As String, ByVal _Asset As Asset) As CoreResponse

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim _ourIP As String = GetIP()
        Dim Response As New RenleTro.QuataRen.Core.CoreResponse(ErrorCode.UnknownFailure, "Unknown Failure")
        Dim _StationMaster As StationMaster = Nothing
        Dim bDone As Boolean = True
        Dim sSQLErr As String = String.Empty
        ' Stays empty when _Asset is Nothing, so the lookup then runs with an empty id.
        Dim tmpAssetID As String = String.Empty
        Dim tmpAsset As Asset = Nothing


        Using cn As New SqlClient.SqlConnection(GetRenroVoSqlConnectionString)
            Dim ErrorMessage As String = ""
            If OpenConnection(cn, ErrorMessage) Then
                Dim cmd As SqlCommand = cn.CreateCommand

                ' Get Station Master By Auth Token
                _StationMaster = GetStationMasterByAuthToken(cn, AuthToken)

                ' Check for error in Station Master
                If _StationMaster Is Nothing Then
                    GoTo Cleanup
                End If

                If _StationMaster.IsError Then
                    Response.SetError(_StationMaster.ErrCode, _StationMaster.ErrMsg)
                    GoTo Cleanup
                End If

                ' Raise Event up Stack
                RaiseEvent ClientTransactionReceived(_StationMaster, "AssetMaster_Upsert")

                ' Check to see if we have existing Asset
                If _Asset IsNot Nothing Then tmpAssetID = _Asset.AssetId

                ' bDone reflects whether the lookup query succeeded, not whether a row was found.
                ' If the lookup fails, a transaction is still opened and then goes straight to the
                ' rollback branch with the lookup's message.
                bDone = _Asset_GetByAssetId(cn, tmpAssetID, tmpAsset, sSQLErr)

                ' Start Transaction
                Dim SqlTrans As SqlTransaction = cn.BeginTransaction("AssetMasterUpsert")
                cmd.Transaction = SqlTrans

                ' Upsert Asset Master
                If bDone Then

                    Response.ClearError()
                    AppLogger.LogMsg(LogLevel.Trace, "InternalAssetMaster_Upsert- before 'Upsert AssetMaster': ")

                    ' Update only when the lookup returned an asset with a non-blank AssetId. The
                    ' null-conditional Trim turns a Nothing id into Nothing, which IsNullOrEmpty
                    ' treats as blank. For example, an AssetId of "  " trims to "" and takes the
                    ' insert branch.
                    If bDone AndAlso tmpAsset IsNot Nothing AndAlso Not String.IsNullOrEmpty(tmpAsset.AssetId?.Trim) Then
                        ' The update writes the caller's _Asset, not the row that the lookup
                        ' returned.
                        bDone = _Asset_Update(cmd, _Asset, sSQLErr)
                    Else
                        bDone = _Asset_Insert(cmd, _Asset, sSQLErr)
                    End If

                    
                Else
                    Response.SetError(ErrorCode.DatabaseError, sSQLErr)
                End If


                'Commit Transaction if Necessary
                If bDone Then
                    Try
                        ' After a successful commit the jump to Cleanup skips the rollback branch.
                        sqlTrans.Commit()
                        Response.ClearError()
                        GoTo Cleanup
                    Catch ex As Exception
                        AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_Upsert - SQL Trans Commit Exception: {0}", ex.Message)
                        Response.SetError(ErrorCode.DatabaseError, ex.Message)
                        Try
                            bDone = False
                            sqlTrans.Rollback()
                        Catch ex2 As Exception
                            AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_Upsert - SQL Trans RollBack Exception: {0}", ex2.Message)
                        End Try
                        GoTo Cleanup
                    End Try

                Else

                    Try
                        ' Rollback Transaction
                        AppLogger.LogMsg(LogLevel.Trace, "InternalAssetMaster_Upsert Rolling Back ")
                        Response.SetError(ErrorCode.DatabaseError, sSQLErr)
                        sqlTrans.Rollback()
                        GoTo Cleanup
                    Catch ex As Exception
                        AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_Upsert - SQL Trans RollBack Exception: {0}", ex.Message)
                        GoTo Cleanup
                    End Try
                End If

            Else
                Response.SetError(ErrorCode.DatabaseError, "Sql Connection Failed")
                GoTo Cleanup
            End If
' This Cleanup has no explicit Close; disposal at End Using releases the connection.
Cleanup:
        End Using

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "{0} - InternalAssetMaster_Upsert: {1}:{2} - {3}ms", DateTime.Now.ToString, AuthToken, _ourIP, sw.ElapsedMilliseconds.ToString)


        Response.CurrentTime = DateTime.Now
        Return Response

    End Function

    ' Asset By Asset Id function
    Public Function AssetMaster_GetByAssetId(ByVal AuthToken As String, ByVal AssetId As String) As Asset Implements ICoreService.AssetMaster_GetByAssetId
        Return InternalAssetMaster_GetByAssetId(AuthToken, AssetId)
    End Function

    ' Asset By Asset Id function
    Friend Shared Function InternalAssetMaster_GetByAssetId(ByVal AuthToken As String, ByVal AssetId As String) As Asset

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim _ourIP As String = GetIP()

        ' Starts in UnknownFailure, and the lookup below fills it or replaces it by reference.
        Dim Response As New RenleTro.QuataRen.Core.Asset(ErrorCode.UnknownFailure, "Unknown Failure")
        Dim _StationMaster As StationMaster
        Dim sSQLReason As String = String.Empty
        ' Serves as the placeholder for every date field of the blank asset built below.
        Dim dtMinDate As New Date(1901, 1, 1)

        Dim cn As New SqlClient.SqlConnection(GetRenroVoSqlConnectionString())

            Try
                Dim ErrorMessage As String = ""
                If OpenConnection(cn, ErrorMessage) Then
                    Dim cmd As SqlCommand = cn.CreateCommand

                    ' Get Station Master By Auth Token
                    _StationMaster = GetStationMasterByAuthToken(cn, AuthToken)
                    If _StationMaster Is Nothing Then
                        ' Here, unlike in the observation and upsert methods, a Nothing station
                        ' master is reported explicitly as an authentication failure.
                        Response.SetError(ErrorCode.AuthenticationFaliure, "Station Master is nothing!")
                        GoTo Cleanup
                    ElseIf _StationMaster.IsError Then
                        ' Check for error in Station Master
                        Response.SetError(_StationMaster.ErrCode, _StationMaster.ErrMsg)
                        GoTo Cleanup
                    End If

                    ' Get Asset Based on Asset Id
                    Response.ClearError()

                    ' A False return means the query failed, which gives DatabaseError. A True
                    ' return with IsError set means no usable asset was found, for example
                    ' NotFound. That case returns the placeholder asset below and keeps the
                    ' lookup's error code set.
                    If Not _Asset_GetByAssetId(cn, AssetId, Response, sSQLReason) Then
                        Response.SetError(ErrorCode.DatabaseError, sSQLReason)
                        AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_GetByAssetID: Database Error")
                        GoTo Cleanup
                    Else
                        If Not Response.IsError Then
                            Response.ClearError()
                        Else
                            ' Populate a blank asset
                            With Response
                                ' Fills in known values so the caller gets "Unknown" ids and
                                ' 1901-01-01 dates instead of whatever the lookup left in those
                                ' fields.
                                .RecordId = 0
                                .RFIDEPC = "Unknown"
                                .RFIDTID = ""
                                .TagFilterValue = 0
                                .TagType = QuataRen96.TagType.Unknown
                                .AssetId = "Unknown"
                                .CreateDate = dtMinDate
                                .LastSeenStation = ""
                                .LastSeen = dtMinDate
                                .Location = ""
                                .Description = ""
                                .Notes = ""
                                .Status = ""
                                .HN = ""
                                .LoadDate = dtMinDate
                                .LoadNumber = ""
                                .LoadStatus = ""
                                .CompleteDate = dtMinDate
                                .TimeStamp = dtMinDate
                                .Field1Name = ""
                                .Field1Value = ""
                                .Field2Name = ""
                                .Field2Value = ""
                            End With
                        End If
                    End If
                Else
                    Response.SetError(ErrorCode.DatabaseError, "Unable to Connect to Database.")
                    AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_GetByAssetID: Unable To Connect to Database")
                    GoTo Cleanup

                End If

            Catch ex As Exception
                ' Logs the message together with the full exception text, including the stack
                ' trace.
                AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_GetByAssetId - Error:  {0}", ex.Message & vbNewLine & ex.ToString())
                Response.SetError(ErrorCode.DatabaseError, ex.Message)
                ' Leaving the Catch by GoTo still runs the Finally block first, so the connection
                ' is disposed before Cleanup.
                GoTo Cleanup

            Finally

                If cn IsNot Nothing Then
                    cn.Dispose()
                End If

            End Try

' Reached both by falling out of the Try and by the jumps above; by this point the Finally block
' has already disposed the connection.
Cleanup:

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "InternalAssetMaster_GetByAssetId: {0}  : {1}ms", _ourIP, sw.ElapsedMilliseconds.ToString)

        'Return the Asset to caller (note this will either cause a Fault or Response to be thrown at client end)
        Response.CurrentTime = DateTime.Now()
        Return Response

    End Function

    ' Assets By Status function
    Public Function AssetMaster_GetByStatus(ByVal AuthToken As String, ByVal Status As String) As AssetListResp Implements ICoreService.AssetMaster_GetByStatus
        Return InternalAssetMaster_GetByStatus(AuthToken, Status)
    End Function

    ' Assets By Status function 
    Friend Shared Function InternalAssetMaster_GetByStatus(ByVal AuthToken As String, ByVal Status As String) As AssetListResp

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim _ourIP As String = GetIP()
        Dim Response As New RenleTro.QuataRen.Core.AssetListResp(ErrorCode.UnknownFailure, "Unknown Failue")
        ' Stays Nothing unless the status lookup assigns a list by reference.
        Dim _RespList As List(Of Asset) = Nothing
        Dim _StationMaster As StationMaster
        Dim sSQLReason As String = String.Empty

        Dim cn As New SqlClient.SqlConnection(GetRenroVoSqlConnectionString())
            Try
                Dim ErrorMessage As String = ""
                If OpenConnection(cn, ErrorMessage) Then
                    Dim cmd As SqlCommand = cn.CreateCommand

                    ' Get Station Master By Auth Token
                    _StationMaster = GetStationMasterByAuthToken(cn, AuthToken)
                    If _StationMaster Is Nothing Then
                        Response.SetError(ErrorCode.AuthenticationFaliure, "Station Master is nothing!")
                        GoTo Cleanup
                    ElseIf _StationMaster.IsError Then
                        ' Check for error in Station Master
                        Response.SetError(_StationMaster.ErrCode, _StationMaster.ErrMsg)
                        GoTo Cleanup
                    End If


                    ' Get Assets Based on Status
                    Response.ClearError()

                    ' A False return from the lookup reports DatabaseError with the lookup's
                    ' message and leaves AssetList unset.
                    If Not _Asset_GetByStatus(cn, Status, _RespList, sSQLReason) Then
                        Response.SetError(ErrorCode.DatabaseError, sSQLReason)
                        GoTo Cleanup
                    Else
                        Response.ClearError()
                        Response.AssetList = _RespList
                        ' Reading Count needs the lookup to have assigned a list; if it returns
                        ' True with Nothing, the exception is caught below and reported as
                        ' DatabaseError.
                        Response.AssetListCnt = _RespList.Count

                    End If
                Else
                    Response.SetError(ErrorCode.DatabaseError, "Unable to Connect to Database.")
                    GoTo Cleanup

                End If


            Catch ex As Exception
                AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_GetByStatus - Error:  {0}", ex.Message & vbNewLine & ex.ToString())
                Response.SetError(ErrorCode.DatabaseError, ex.Message)
                GoTo Cleanup

            Finally
                If cn IsNot Nothing Then
                    cn.Dispose()
                End If
            End Try

Cleanup:

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "InternalAssetMaster_GetByStatus: {0}  : {1}ms", _ourIP, sw.ElapsedMilliseconds.ToString)

        'Return the AssetListResp to caller (note this will either cause a Fault or Response to be thrown at client end)
        Response.CurrentTime = DateTime.Now()
        Return Response

    End Function


    ' Asset By Load Date Id function
    Public Function AssetMaster_GetByLoadDate(ByVal AuthToken As String, ByVal LoadDate As Date) As AssetListResp Implements ICoreService.AssetMaster_GetByLoadDate
        Return InternalAssetMaster_GetByLoadDate(AuthToken, LoadDate)
    End Function

    ' Asset By Load Date function 
    Friend Shared Function InternalAssetMaster_GetByLoadDate(ByVal AuthToken As String, ByVal LoadDate As Date) As AssetListResp

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim _ourIP As String = GetIP()
        Dim Response As New RenleTro.QuataRen.Core.AssetListResp(ErrorCode.UnknownFailure, "Unknown Failue")
        Dim _RespList As List(Of Asset) = Nothing
        Dim _StationMaster As StationMaster
        Dim sSQLReason As String = String.Empty

        Dim cn As New SqlClient.SqlConnection(GetRenroVoSqlConnectionString())
            Try
                Dim ErrorMessage As String = ""
                If OpenConnection(cn, ErrorMessage) Then
                    Dim cmd As SqlCommand = cn.CreateCommand

                    ' Get Station Master By Auth Token
                    _StationMaster = GetStationMasterByAuthToken(cn, AuthToken)
                    If _StationMaster Is Nothing Then
                        Response.SetError(ErrorCode.AuthenticationFaliure, "Station Master is nothing!")
                        GoTo Cleanup
                    ElseIf _StationMaster.IsError Then
                        ' Check for error in Station Master
                        Response.SetError(_StationMaster.ErrCode, _StationMaster.ErrMsg)
                        GoTo Cleanup
                    End If

                    ' Get Assets Based on Load Date
                    Response.ClearError()

                    ' The lookup decides how LoadDate is matched; this method applies no date
                    ' range or rounding of its own.
                    If Not _Asset_GetByLoadDate(cn, LoadDate, _RespList, sSQLReason) Then
                        Response.SetError(ErrorCode.DatabaseError, sSQLReason)
                        GoTo Cleanup
                    Else
                        Response.ClearError()
                        Response.AssetList = _RespList
                        ' On success the error is cleared and the count mirrors the list, so an
                        ' empty result returns zero with no error.
                        Response.AssetListCnt = _RespList.Count
                    End If

                Else
                    Response.SetError(ErrorCode.DatabaseError, "Unable to Connect to Database.")
                    GoTo Cleanup

                End If


            Catch ex As Exception
                AppLogger.LogMsg(LogLevel.Debug, "InternalAssetMaster_GetByLoadDate - Error:  {0}", ex.Message & vbNewLine & ex.ToString())
                Response.SetError(ErrorCode.DatabaseError, ex.Message)
                GoTo Cleanup

            Finally
                If cn IsNot Nothing Then
                    cn.Dispose()
                End If
            End Try

Cleanup:

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "InternalAssetMaster_GetByLoadDate: {0}  : {1}ms", _ourIP, sw.ElapsedMilliseconds.ToString)

        'Return the AssetListResp to caller (note this will either cause a Fault or Response to be thrown at client end)
        Response.CurrentTime = DateTime.Now()
        ' CurrentTime is stamped on every path, including failures, before the response goes back
        ' to the client.
        Return Response
    End Function



#End Region

#Region " Print Label "

    ' Insert Printed Label when someone logs Asset Off of Load 
    Public Function PrintLabel_Insert(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Insert
        ' Returns the CoreResponse from the shared implementation without changing it.
        Return InternalPrintLabel_Insert(AuthToken, TheLabel)
    End Function

#End Region

#End Region


End Class
