' Serves label-print records over the ICoreService contract: inserts, updates and deletes run
' inside a SQL transaction, and three queries return lists of LabelPrint. Each public method only
' forwards to a Shared Friend Internal version, which does all the work. Every Internal method
' opens its own connection and resolves the caller's StationMaster from the auth token. Only after
' that check passes does it call the underscore helper that runs the SQL. The reply starts as
' GeneralError and is cleared once the station check passes, then set again if a later step fails;
' each method logs its elapsed time and stamps CurrentTime before returning.
Imports System
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Discovery

Imports RenleTro
Imports RenleTro.QuataRen.Core
Imports RenleTro.Logger

Imports LogicNP
Imports LogicNP.CryptoLicensing

Imports RenroVo.QuataRen.TagStructure

Partial Public Class RenroVoCoreService
    Implements ICoreService

#Region "PrintLabel Transations"

    ''' <summary>
    ''' Inserts one label inside a transaction named "PrintLabel_Insert" and reports the outcome
    ''' through a CoreResponse. A failed connection gives SqlError "Sql Connection Failed", and a
    ''' station error gives the station's own code and message. A False helper result gives SqlError
    ''' with the helper's text. A failed commit gives SqlError with the exception's message. Outside
    ''' the commit and rollback Try blocks nothing is caught, so an exception from the token lookup
    ''' or BeginTransaction propagates to the caller without the trace log or timestamp.
    ''' </summary>
    Friend Shared Function InternalPrintLabel_Insert(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse
        ' Started before the connection opens, so the logged time includes connecting, the station
        ' lookup and the commit.
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim ipAddress As String = GetIP()
        ' Pessimistic default: any path that never sets the reply returns GeneralError "Unknown
        ' Failure".
        Dim resp As CoreResponse = New CoreResponse(ErrorCode.GeneralError, "Unknown Failure")
        Dim sm As StationMaster = Nothing
        Dim errTxt As String = String.Empty

        Using conn As SqlConnection = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
            If OpenConnection(conn, "") Then
                ' The command is created before the transaction exists, so it must be tied to the
                ' transaction before the helper runs it; SqlClient rejects a command on a
                ' connection with a pending local transaction unless its Transaction is set.
                Dim sqlCmd As SqlCommand = conn.CreateCommand
                sm = GetStationMasterByAuthToken(conn, AuthToken)
                ' In this method nothing touches resp on this branch, so the caller receives the
                ' default GeneralError "Unknown Failure".
                If sm Is Nothing Then
                    'Handled and passed back in function above.
                Else
                    If sm.IsError Then
                        resp.SetError(sm.ErrCode, sm.ErrMsg)
                    Else
                        'We have a good Station Master record.  ----------------
                        'Start a transaction too
                        RaiseEvent ClientTransactionReceived(sm, "PrintLabel_Insert")
                        ' The transaction begins only after the station is validated, so a
                        ' rejected token never opens one and never needs a rollback.
                        Dim trans As SqlTransaction = conn.BeginTransaction("PrintLabel_Insert")
                        sqlCmd.Transaction = trans
                        ' The error is cleared before the write, so from here the helper's
                        ' outcome decides the reply. The False branch and a failed commit set
                        ' SqlError again.
                        resp.ClearError()

                        AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_Insert- before 'Update_PrintLabel_Insert': ")

                        ' The helper receives the command already bound to the transaction, plus
                        ' errTxt to fill when it returns False; nothing it writes is kept unless
                        ' the commit below succeeds.
                        If _PrintLabel_Insert(sqlCmd, TheLabel, errTxt) Then
                            Try
                                trans.Commit()
                                resp.ClearError()
                            Catch tEx As Exception
                                ' A commit failure is recorded as SqlError with the exception
                                ' message before the rollback is tried.
                                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Insert - SQL Trans Commit Exception: {0}", tEx.Message)
                                resp.SetError(ErrorCode.SqlError, tEx.Message)
                                Try
                                    ' If this rollback also throws, that exception is only logged,
                                    ' so the reply keeps the commit's message rather than the
                                    ' rollback's.
                                    trans.Rollback()
                                Catch tRbEx As Exception
                                    AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Insert - SQL Trans RollBack Exception: {0}", tRbEx.Message)
                                End Try
                                ' Leaves the outer Try at once; control continues to the timing
                                ' log below.
                                Exit Try
                            End Try
                        Else
                            Try
                                AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_Insert Rolling Back ")
                                ' The error is set before Rollback, so the reply carries the
                                ' helper's text even if the rollback throws.
                                resp.SetError(ErrorCode.SqlError, errTxt)
                                trans.Rollback()
                            Catch tRbEx As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Insert - SQL Trans RollBack Exception: {0}", tRbEx.Message)
                            End Try
                        End If
                    End If
                End If
            Else
                ' Reached when OpenConnection returns False; the station is never looked up, so no
                ' event is raised.
                resp.SetError(ErrorCode.SqlError, "Sql Connection Failed")
            End If
        End Using

        sw.Stop()
        ' Each log entry carries the current time, the fixed "***" marker, the caller's IP from
        ' GetIP and the elapsed milliseconds, for example "... InternalPrintLabel_Insert: ***:<ip>
        ' - 42ms".
        AppLogger.LogMsg(LogLevel.Trace, "{0} - InternalPrintLabel_Insert: {1}:{2} - {3}ms", _
                              DateTime.Now.ToString, "***", ipAddress, sw.ElapsedMilliseconds.ToString)
        ' Stamped last, after the connection is disposed, so the time reflects when the reply was
        ' built.
        resp.CurrentTime = DateTime.Now
        Return resp
    End Function

    ''' <summary>
    ''' Contract entry point; all logic lives in the Shared method so other code in the class can
    ''' call it without an instance.
    ''' </summary>
    Public Function PrintLabel_Update(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Update
        Return InternalPrintLabel_Update(AuthToken, TheLabel)
    End Function

    ''' <summary>
    ''' Same flow as the insert, in a transaction named "PrintLabel_Update" with _PrintLabel_Update
    ''' doing the write. The failure codes match: connection, station, helper False or commit
    ''' exception. A missing StationMaster again leaves the default GeneralError.
    ''' </summary>
    Friend Shared Function InternalPrintLabel_Update(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim ipAddress As String = GetIP()
        Dim resp As CoreResponse = New CoreResponse(ErrorCode.GeneralError, "Unknown Failure")
        Dim sm As StationMaster = Nothing
        Dim errTxt As String = String.Empty

        Using conn As SqlConnection = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
            If OpenConnection(conn, "") Then
                Dim sqlCmd As SqlCommand = conn.CreateCommand
                sm = GetStationMasterByAuthToken(conn, AuthToken)
                If sm Is Nothing Then
                    'Handled and passed back in function above.
                Else
                    If sm.IsError Then
                        resp.SetError(sm.ErrCode, sm.ErrMsg)
                    Else
                        'We have a good Station Master record.  ----------------
                        'Start a transaction too
                        RaiseEvent ClientTransactionReceived(sm, "PrintLabel_Update")
                        Dim trans As SqlTransaction = conn.BeginTransaction("PrintLabel_Update")
                        sqlCmd.Transaction = trans
                        ' Cleared before the write, so from here the helper's result alone decides
                        ' the reply; the False branch and a commit failure set SqlError again.
                        resp.ClearError()

                        AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_Update- before 'Update _PrintLabel_Update': ")

                        ' The helper gets the transaction-bound command and the whole LabelPrint;
                        ' errTxt holds its message when it returns False.
                        If _PrintLabel_Update(sqlCmd, TheLabel, errTxt) Then
                            Try
                                trans.Commit()
                                resp.ClearError()
                            Catch tEx As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Update - SQL Trans Commit Exception: {0}", tEx.Message)
                                resp.SetError(ErrorCode.SqlError, tEx.Message)
                                Try
                                    trans.Rollback()
                                Catch tRbEx As Exception
                                    AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Update - SQL Trans RollBack Exception: {0}", tRbEx.Message)
                                End Try
                                Exit Try
                            End Try
                        Else
                            Try
                                AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_Update Rolling Back ")
                                ' Set before Rollback so the helper's message survives a rollback
                                ' exception.
                                resp.SetError(ErrorCode.SqlError, errTxt)
                                trans.Rollback()
                            Catch tRbEx As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Update - SQL Trans RollBack Exception: {0}", tRbEx.Message)
                            End Try
                        End If
                    End If
                End If
            Else
                resp.SetError(ErrorCode.SqlError, "Sql Connection Failed")
            End If
        End Using

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "{0} - InternalPrintLabel_Update: {1}:{2} - {3}ms", _
                              DateTime.Now.ToString, "***", ipAddress, sw.ElapsedMilliseconds.ToString)
        resp.CurrentTime = DateTime.Now
        Return resp
    End Function

    ''' <summary>
    ''' Deletes by asset id string rather than by a LabelPrint object.
    ''' </summary>
    Public Function PrintLabel_Delete(ByVal AuthToken As String, ByVal AssetId As String) As CoreResponse Implements ICoreService.PrintLabel_Delete
        Return InternalPrintLabel_Delete(AuthToken, AssetId)
    End Function

    ''' <summary>
    ''' Same transactional flow as insert and update, in a transaction named "PrintLabel_Delete".
    ''' Only the AssetId reaches _PrintLabel_DeleteByAssetId, and its True or False result decides
    ''' whether the work is committed or rolled back.
    ''' </summary>
    Friend Shared Function InternalPrintLabel_Delete(ByVal AuthToken As String, ByVal AssetId As String) As CoreResponse
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim ipAddress As String = GetIP()
        Dim resp As CoreResponse = New CoreResponse(ErrorCode.GeneralError, "Unknown Failure")
        Dim sm As StationMaster = Nothing
        Dim errTxt As String = String.Empty

        Using conn As SqlConnection = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
            If OpenConnection(conn, "") Then
                Dim sqlCmd As SqlCommand = conn.CreateCommand
                sm = GetStationMasterByAuthToken(conn, AuthToken)
                If sm Is Nothing Then
                    'Handled and passed back in function above.
                Else
                    If sm.IsError Then
                        resp.SetError(sm.ErrCode, sm.ErrMsg)
                    Else
                        'We have a good Station Master record.  ----------------
                        'Start a transaction too
                        RaiseEvent ClientTransactionReceived(sm, "PrintLabel_Delete")
                        Dim trans As SqlTransaction = conn.BeginTransaction("PrintLabel_Delete")
                        sqlCmd.Transaction = trans
                        resp.ClearError()

                        AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_Delete- before 'Update _PrintLabel_Delete': ")

                        ' Any change the helper makes stays pending until the commit below, so a
                        ' False return or a failed commit leaves the table unchanged after
                        ' rollback.
                        If _PrintLabel_DeleteByAssetId(sqlCmd, AssetId, errTxt) Then
                            Try
                                trans.Commit()
                                resp.ClearError()
                            Catch tEx As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Delete - SQL Trans Commit Exception: {0}", tEx.Message)
                                resp.SetError(ErrorCode.SqlError, tEx.Message)
                                Try
                                    trans.Rollback()
                                Catch tRbEx As Exception
                                    AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Delete - SQL Trans RollBack Exception: {0}", tRbEx.Message)
                                End Try
                                Exit Try
                            End Try
                        Else
                            Try
                                AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_Delete Rolling Back ")
                                ' Same ordering as the other writes: the error is recorded first,
                                ' then the rollback is attempted.
                                resp.SetError(ErrorCode.SqlError, errTxt)
                                trans.Rollback()
                            Catch tRbEx As Exception
                                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_Delete - SQL Trans RollBack Exception: {0}", tRbEx.Message)
                            End Try
                        End If
                    End If
                End If
            Else
                resp.SetError(ErrorCode.SqlError, "Sql Connection Failed")
            End If
        End Using

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "{0} - InternalPrintLabel_Delete: {1}:{2} - {3}ms", _
                              DateTime.Now.ToString, "***", ipAddress, sw.ElapsedMilliseconds.ToString)
        resp.CurrentTime = DateTime.Now
        Return resp
    End Function

    ''' <summary>
    ''' Returns the labels that match the given print flag; the work happens in the Shared method.
    ''' </summary>
    Public Function PrintLabel_GetByPrintLabel(ByVal AuthToken As String, ByVal _PrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByPrintLabel
        Return InternalPrintLabel_GetByPrintLabel(AuthToken, _PrintLabel)
    End Function

    ''' <summary>
    ''' Read-only query, so no transaction is opened and the helper receives the connection rather
    ''' than a command. Unlike the write methods, a missing StationMaster is reported explicitly as
    ''' StationMasterError. The whole body sits in a Try, so every path reaches the timing log and
    ''' timestamp.
    ''' </summary>
    Friend Shared Function InternalPrintLabel_GetByPrintLabel(ByVal AuthToken As String, ByVal _PrintLabel As Boolean) As LabelPrintListResp
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim ipAddress As String = GetIP()
        Dim resp As LabelPrintListResp = New LabelPrintListResp(ErrorCode.GeneralError, "Unknown Failue")
        Dim ObjList As List(Of LabelPrint) = Nothing
        Dim sm As StationMaster
        Dim errTxt As String = String.Empty

        Using conn As SqlConnection = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
            ' Exceptions inside this block are logged and not rethrown. The reply goes back
            ' with SqlError and the exception's message.
            Try

                If OpenConnection(conn, "") Then
                    Dim sqlCmd As SqlCommand = conn.CreateCommand

                    sm = GetStationMasterByAuthToken(conn, AuthToken)

                    If sm Is Nothing Then
                        ' Here a Nothing station gets its own error code instead of falling
                        ' through to the default GeneralError.
                        resp.SetError(ErrorCode.StationMasterError, "Station Master is nothing!")
                    Else
                        If sm.IsError Then
                            resp.SetError(sm.ErrCode, sm.ErrMsg)
                        Else
                            resp.ClearError()
                            ' The list and errTxt come back through the arguments; the return
                            ' value alone decides success.
                            If _PrintLabel_GetByPrintLabel(conn, _PrintLabel, ObjList, errTxt) Then
                                resp.ClearError()
                                ' The reply holds the helper's list itself, and PrintLabelCnt
                                ' mirrors its size, so a helper returning three rows gives a count
                                ' of 3; an empty list gives 0 with no error.
                                resp.PrintLabelList = ObjList
                                ' This depends on the helper leaving ObjList non-Nothing
                                ' whenever it returns True. Otherwise Count throws, and the
                                ' outer Catch logs the exception and reports SqlError.
                                resp.PrintLabelCnt = ObjList.Count
                            Else
                                resp.SetError(ErrorCode.SqlError, errTxt)
                            End If
                        End If
                    End If
                Else
                    ' The connection message differs from the write methods' "Sql Connection
                    ' Failed", so callers matching on text see two variants.
                    resp.SetError(ErrorCode.SqlError, "Unable to Connect to Database.")
                End If

            Catch ex As Exception
                ' The full exception, including the stack trace, goes to the log at Warning, while
                ' the reply carries only ex.Message.
                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_GetByPrintLabel - Error:  {0}", ex.Message & vbNewLine & ex.ToString)
                resp.SetError(ErrorCode.SqlError, ex.Message)
            End Try
        End Using

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_GetByPrintLabel: {0}  : {1}ms",
                              ipAddress, sw.ElapsedMilliseconds.ToString)
        resp.CurrentTime = DateTime.Now
        Return resp
    End Function

    Public Function PrintLabel_GetByReprintLabel(ByVal AuthToken As String, ByVal _RePrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByReprintLabel
        Return InternalPrintLabel_GetByReprintLabel(AuthToken, _RePrintLabel)
    End Function

    ''' <summary>
    ''' Mirror of the print-flag query, filtering on the reprint flag through
    ''' _PrintLabel_GetByReprintLabel. It uses the same error mapping: StationMasterError for a
    ''' missing station, SqlError for a failed connection, a helper False or any exception.
    ''' </summary>
    Friend Shared Function InternalPrintLabel_GetByReprintLabel(ByVal AuthToken As String, ByVal _RePrintLabel As Boolean) As LabelPrintListResp
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim ipAddress As String = GetIP()
        Dim resp As LabelPrintListResp = New LabelPrintListResp(ErrorCode.GeneralError, "Unknown Failue")
        Dim ObjList As List(Of LabelPrint) = Nothing
        Dim sm As StationMaster
        Dim errTxt As String = String.Empty

        Using conn As SqlConnection = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
            Try

                If OpenConnection(conn, "") Then
                    Dim sqlCmd As SqlCommand = conn.CreateCommand

                    sm = GetStationMasterByAuthToken(conn, AuthToken)

                    If sm Is Nothing Then
                        resp.SetError(ErrorCode.StationMasterError, "Station Master is nothing!")
                    Else
                        If sm.IsError Then
                            resp.SetError(sm.ErrCode, sm.ErrMsg)
                        Else
                            resp.ClearError()
                            ' A True result with an empty list is still success, with a count of
                            ' 0.
                            If _PrintLabel_GetByReprintLabel(conn, _RePrintLabel, ObjList, errTxt) Then
                                resp.ClearError()
                                resp.PrintLabelList = ObjList
                                ' Same dependency as the print-flag query: a True result must come
                                ' with a list, or Count throws and the Catch below reports
                                ' SqlError.
                                resp.PrintLabelCnt = ObjList.Count
                            Else
                                resp.SetError(ErrorCode.SqlError, errTxt)
                            End If
                        End If
                    End If
                Else
                    resp.SetError(ErrorCode.SqlError, "Unable to Connect to Database.")
                End If

            Catch ex As Exception
                AppLogger.LogMsg(LogLevel.Warning, "InternalPrintLabel_GetByReprintLabel - Error:  {0}", ex.Message & vbNewLine & ex.ToString)
                resp.SetError(ErrorCode.SqlError, ex.Message)
            End Try
        End Using

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "InternalPrintLabel_GetByReprintLabel: {0}  : {1}ms",
                              ipAddress, sw.ElapsedMilliseconds.ToString)
        resp.CurrentTime = DateTime.Now
        Return resp
    End Function

    Public Function PrintLabel_GetByAssetId(ByVal AuthToken As String, ByVal _AssetId As String) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByAssetId
        Return InternalPrintLabel_GetByAssetId(AuthToken, _AssetId)
    End Function

    ''' <summary>
    ''' Looks labels up by asset id and returns them as a list with a count. The flow and error
    ''' codes match the two flag queries, with _PrintLabel_GetByAssetId supplying the rows.
    ''' </summary>
    Friend Shared Function InternalPrintLabel_GetByAssetId(ByVal AuthToken As String, ByVal _AssetId As String) As LabelPrintListResp
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim ipAddress As String = GetIP()
        Dim resp As LabelPrintListResp = New LabelPrintListResp(ErrorCode.GeneralError, "Unknown Failue")
        Dim ObjList As List(Of LabelPrint) = Nothing
        Dim sm As StationMaster
        Dim errTxt As String = String.Empty

        Using conn As SqlConnection = New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
            Try

                If OpenConnection(conn, "") Then
                    Dim sqlCmd As SqlCommand = conn.CreateCommand

                    sm = GetStationMasterByAuthToken(conn, AuthToken)

                    If sm Is Nothing Then
                        resp.SetError(ErrorCode.StationMasterError, "Station Master is nothing!")
                    Else
                        If sm.IsError Then
                            resp.SetError(sm.ErrCode, sm.ErrMsg)
                        Else
                            resp.ClearError()
                            ' An asset id with no matching rows is not an error if the helper
                            ' returns True; the reply then carries a count of 0.
                            If _PrintLabel_GetByAssetId(conn, _AssetId, ObjList, errTxt) Then
                                resp.ClearError()
                                resp.PrintLabelList = ObjList
                                resp.PrintLabelCnt = ObjList.Count
                            Else
                                resp.SetError(ErrorCode.SqlError, errTxt)
                            End If
                        End If
                    End If
                Else
                    resp.SetError(ErrorCode.SqlError, "Unable to Connect to Database.")
                End If

            Catch ex As Exception
                ' The log entries here omit the "Internal" prefix that the other methods use, so
                ' log searches for this query must use "PrintLabel_GetByAssetId".
                AppLogger.LogMsg(LogLevel.Warning, "PrintLabel_GetByAssetId - Error:  {0}", ex.Message & vbNewLine & ex.ToString)
                resp.SetError(ErrorCode.SqlError, ex.Message)
            End Try
        End Using

        sw.Stop()
        AppLogger.LogMsg(LogLevel.Trace, "PrintLabel_GetByAssetId: {0}  : {1}ms",
                              ipAddress, sw.ElapsedMilliseconds.ToString)
        ' Set after the Using block, so even a logged exception still gets a timestamped
        ' reply.
        resp.CurrentTime = DateTime.Now
        Return resp
    End Function

#End Region

End Class
