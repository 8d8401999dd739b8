' Reads the asset rows for one calendar day from AssetMaster, and reads, inserts, updates and
' deletes rows in RFIDLabelPrint, all as shared private members of the partial core service class.
' The two read methods take a SqlConnection, open it through OpenConnection when it is closed, and
' build a fresh list row by row. That list is handed back through a ByRef argument only after
' every row has been mapped. The write methods take a command supplied by the caller, replace its
' parameters and text, open its connection if needed, and report exception text through ErrMsg.
' Every method returns a Boolean success flag, and null dates are read back as the same 1901-01-01
' fallback that the writers clamp earlier dates up to.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports RenleTro.Data
Imports RenleTro.QuataRen.Core.Utilities

Partial Public Class RenroVoCoreService
    Implements RenleTro.QuataRen.Core.ICoreService


#Region "Asset "

    ''' <summary>
    ''' Loads every AssetMaster row whose LoadDate falls on the calendar day of _LoadDate; the time
    ''' of day is ignored. It returns True and replaces _AssetLst only when the query and all row
    ''' mapping succeed, and a day with no rows gives True and an empty list. On failure _AssetLst
    ''' keeps whatever the caller passed in, ErrMsg is not set, and the cause goes only to the debug
    ''' log.
    ''' </summary>
    Private Shared Function _Asset_GetByLoadDate(ByVal SqlConn As SqlConnection, ByVal _LoadDate As DateTime, ByRef _AssetLst As List(Of Asset), ByRef ErrMsg As String) As Boolean
        Dim OK As Boolean = False

        Dim newObj As Asset = Nothing
        Dim AllObj As List(Of Asset) = Nothing
        ' This is the fallback for null date columns, so a missing date reads as 1901-01-01 rather
        ' than DateTime.MinValue.
        Dim _origDate As New DateTime(1901, 1, 1)
        ' The command is bound to SqlConn here. Its text is assigned again inside the Try with the
        ' same query.
        Using sqlCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT [RecordId] ,[RFIDEPC] ,[RFIDTID] ,[TagFilterValue] ,[TagType] ,[AssetID] ,[CreateDate] " +
                                                                        "      ,[LastSeenStation] ,[LastSeen] ,[Location] ,[Description] ,[Notes] " +
                                                                        "      ,[Status] ,[HN] ,[Rack] ,[Row] ,[LoadDate] " +
                                                                        "      ,[LoadNumber] ,[LoadStatus] ,[CompleteDate] ,[TimeStamp] ,[Field1Name] ,[Field1Value] ,[Field2Name] ,[Field2Value] " +
                                                                        "  FROM [dbo].[AssetMaster] " +
                                                                        "  WHERE [LoadDate] >=  @LoadDate_Start and [LoadDate] < @LoadDate_End ", SqlConn)
            ' If the connection is closed, one attempt is made to open it through OpenConnection.
            If SqlConn.State <> ConnectionState.Open Then OpenConnection(SqlConn, "")
            ' If the connection is still closed, the method returns False before any query runs,
            ' and the Using block still disposes the command.
            If SqlConn.State <> ConnectionState.Open Then Return OK

            Try
                sqlCmd.CommandText = "SELECT [RecordId] ,[RFIDEPC] ,[RFIDTID] ,[TagFilterValue] ,[TagType] ,[AssetID] ,[CreateDate] " +
                                                                        "      ,[LastSeenStation] ,[LastSeen] ,[Location] ,[Description] ,[Notes] " +
                                                                        "      ,[Status] ,[HN] ,[Rack] ,[Row] ,[LoadDate] " +
                                                                        "      ,[LoadNumber] ,[LoadStatus] ,[CompleteDate] ,[TimeStamp] ,[Field1Name] ,[Field1Value] ,[Field2Name] ,[Field2Value] " +
                                                                        "  FROM [dbo].[AssetMaster] " +
                                                                        "  WHERE [LoadDate] >=  @LoadDate_Start and [LoadDate] < @LoadDate_End "

                ' Truncating to midnight builds a half-open window over one day. A value at 14:30
                ' gives a start of 00:00 that day and an end of 00:00 the next day, so a row at
                ' 23:59:59 is included and a row at the next midnight is not.
                Dim _startDate As New DateTime(_LoadDate.Year, _LoadDate.Month, _LoadDate.Day)
                sqlCmd.Parameters.AddWithValue("@LoadDate_Start", _startDate)
                ' AddDays(1) carries correctly across month and year ends, and the query compares
                ' against this bound with <, so the bound itself is excluded.
                sqlCmd.Parameters.AddWithValue("@LoadDate_End", _startDate.AddDays(1))
                AllObj = New List(Of Asset)

                Using sqlRdr As SqlDataReader = sqlCmd.ExecuteReader
                    Try
                        Do While sqlRdr.Read
                            newObj = New Asset

                            newObj.RecordId = SqlConnectionManager.GetIntegerValue(sqlRdr("RecordId"), 0)
                            newObj.RFIDEPC = SqlConnectionManager.GetStringValue(sqlRdr("RFIDEPC"), "Unknown", True)
                            newObj.RFIDTID = SqlConnectionManager.GetStringValue(sqlRdr("RFIDTID"), "", True)
                            ' A null TagFilterValue reads as 1. CShort throws OverflowException
                            ' for a value outside the Short range, and the catch below then fails
                            ' the whole load.
                            newObj.TagFilterValue = CShort(SqlConnectionManager.GetIntegerValue(sqlRdr("TagFilterValue"), 1))
                            ' A null TagType reads as the string "Unknown" before it is converted
                            ' by Asset.TagTypeFromString.
                            newObj.TagType = Asset.TagTypeFromString(SqlConnectionManager.GetStringValue(sqlRdr("TagType"), "Unknown", True))
                            newObj.AssetId = SqlConnectionManager.GetStringValue(sqlRdr("AssetId"), "Unknown", False)
                            newObj.CreateDate = SqlConnectionManager.GetDateValue(sqlRdr("CreateDate"), _origDate)
                            newObj.LastSeenStation = SqlConnectionManager.GetStringValue(sqlRdr("LastSeenStation"), "", True)
                            newObj.LastSeen = SqlConnectionManager.GetDateValue(sqlRdr("LastSeen"), _origDate)
                            newObj.Location = SqlConnectionManager.GetStringValue(sqlRdr("Location"), "", True)
                            newObj.Description = SqlConnectionManager.GetStringValue(sqlRdr("Description"), "", True)
                            newObj.Notes = SqlConnectionManager.GetStringValue(sqlRdr("Notes"), "", True)
                            newObj.Status = SqlConnectionManager.GetStringValue(sqlRdr("Status"), "", True)
                            newObj.HN = SqlConnectionManager.GetStringValue(sqlRdr("HN"), "Unknown", False)
                            newObj.LoadDate = SqlConnectionManager.GetDateValue(sqlRdr("LoadDate"), _origDate)
                            newObj.LoadNumber = SqlConnectionManager.GetStringValue(sqlRdr("LoadNumber"), "", True)
                            newObj.LoadStatus = SqlConnectionManager.GetStringValue(sqlRdr("LoadStatus"), "", True)
                            newObj.CompleteDate = SqlConnectionManager.GetDateValue(sqlRdr("CompleteDate"), _origDate)
                            newObj.TimeStamp = SqlConnectionManager.GetDateValue(sqlRdr("TimeStamp"), _origDate)
                            newObj.Field1Name = SqlConnectionManager.GetStringValue(sqlRdr("Field1Name"), "", True)
                            newObj.Field1Value = SqlConnectionManager.GetStringValue(sqlRdr("Field1Value"), "", True)
                            newObj.Field2Name = SqlConnectionManager.GetStringValue(sqlRdr("Field2Name"), "", True)
                            newObj.Field2Value = SqlConnectionManager.GetStringValue(sqlRdr("Field2Value"), "", True)

                            ' Rack and Row are selected but not copied onto the object.
                            AllObj.Add(newObj)
                        Loop
                        ' The list is published only after the loop finishes. An exception on any
                        ' row discards the partial list and leaves the caller's list unchanged.
                        _AssetLst = AllObj
                        OK = True
                    Catch ex As Exception
                        ' This catch covers reading and mapping errors. They are logged at Debug
                        ' level only, and OK stays False.
                        AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._Asset_GetByLoadDate.UsingSqlRdr Error = {0}", ex.Message + vbNewLine + ex.ToString)
                    End Try
                End Using
            Catch ex As Exception
                ' This catch covers failures of ExecuteReader itself, such as SQL errors or a
                ' dropped connection.
                AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._Asset_GetByLoadDate.UsingSqlCmd Error = {0}", ex.Message + vbNewLine + ex.ToString)
            End Try
        End Using

        Return OK
    End Function

#End Region 'Asset

#Region "RFIDLabelPrint "


#Region "Insert Methods"
    ''' <summary>
    ''' Adds one RFIDLabelPrint row built from TheLabel, using the caller's command and its
    ''' connection, and leaves that connection open afterwards. It returns True when ExecuteNonQuery
    ''' reports at least one affected row. On an exception it sets ErrMsg to the exception message;
    ''' on success ErrMsg is left unchanged.
    ''' </summary>
    Private Shared Function _PrintLabel_Insert(SqlCmd As SqlClient.SqlCommand, TheLabel As LabelPrint, ByRef ErrMsg As String) As Boolean
        Dim OK As Boolean = False
        Dim _origDate As DateTime = New DateTime(1901, 1, 1)

        Try
            AppLogger.LogMsg(LogLevel.Debug, "QuataRen.Core.RenroVoCoreService._PrintLabel_Insert:  Start")

            ' Clearing first lets one command be reused across the insert, update and delete
            ' methods without earlier parameters being carried into this statement.
            SqlCmd.Parameters.Clear()
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@AssetID", TheLabel.AssetId, 50, False))
            ' The AssetType value is sent as an Integer.
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@AssetType", CInt(TheLabel.AssetType)))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField1Val", TheLabel.LabelField1Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField2Val", TheLabel.LabelField2Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField3Val", TheLabel.LabelField3Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField4Val", TheLabel.LabelField4Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField5Val", TheLabel.LabelField5Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField6Val", TheLabel.LabelField6Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@PrinterIPAddress", TheLabel.PrinterIPAddress, 20, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@PrintLabel", TheLabel.PrintLabel))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@ReprintLabel", TheLabel.ReprintLabel))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@QtyToPrint", TheLabel.QtyToPrint))
            ' This clamps TheLabel's own property, so the caller sees the change. An unset
            ' DateTime in year 1 becomes the 1901 fallback, the same value the readers use for
            ' null dates.
            If (TheLabel.OrigPrintDate < _origDate) Then TheLabel.OrigPrintDate = _origDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@OrigPrintDate", TheLabel.OrigPrintDate, False))
            ' TimeStamp gets the same clamp and is also written back into TheLabel.
            If (TheLabel.TimeStamp < _origDate) Then TheLabel.TimeStamp = _origDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TimeStamp", TheLabel.TimeStamp, False))

            ' RecordId is not in the column list, so its value comes from the table definition and
            ' is not read back into TheLabel.
            SqlCmd.CommandText = "INSERT INTO [dbo].[RFIDLabelPrint]" +
                     "            ([AssetId] ,[AssetType] ,[LabelField1Val] ,[LabelField2Val] ,[LabelField3Val] ,[LabelField4Val] ,[LabelField5Val] " +
vbTab + vbTab + "    ,[LabelField6Val] ,[PrinterIPAddress] ,[PrintLabel] ,[ReprintLabel] ,[QtyToPrint] ,[OrigPrintDate] ,[TimeStamp])" +
     "      VALUES" +
       "            (@AssetId ,@AssetType ,@LabelField1Val ,@LabelField2Val ,@LabelField3Val ,@LabelField4Val ,@LabelField5Val    " +
   "        ,@LabelField6Val ,@PrinterIPAddress ,@PrintLabel ,@ReprintLabel ,@QtyToPrint ,@OrigPrintDate ,@TimeStamp) "

            Dim rc As Integer = 0
            ' Unlike the readers, this calls Open directly, so a failure to connect throws and is
            ' reported through the catch below.
            If (SqlCmd.Connection.State <> ConnectionState.Open) Then
                SqlCmd.Connection.Open()
            End If

            ' rc is the affected-row count reported by the server for this statement.
            rc = SqlCmd.ExecuteNonQuery()
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Insert:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Insert:  Result of ExecuteNonQuery  result:{0}", rc.ToString())
            ' Only a positive count counts as success, so an insert reporting zero rows returns
            ' False with ErrMsg unchanged.
            If (rc > 0) Then
                OK = True
            End If
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Insert:  Finished Insert Of Print Label  result:{0}", OK.ToString())

        Catch ex As Exception
            OK = False
            ErrMsg = ex.Message
            AppLogger.LogMsg(LogLevel.Critical, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Insert: Obs: {0} - Ex: {1}", TheLabel.AssetId, ex.Message())
        End Try
        Return OK
    End Function

#End Region 'Insert Methods


#Region "Update Methods"
    ''' <summary>
    ''' Overwrites every label column on all rows whose AssetId matches TheLabel.AssetId; AssetId
    ''' itself is only used for matching. If no row matches, rc is 0 and the result is False with
    ''' ErrMsg unchanged. An exception instead sets ErrMsg, which lets a caller tell the two cases
    ''' apart.
    ''' </summary>
    Private Shared Function _PrintLabel_Update(SqlCmd As SqlClient.SqlCommand, TheLabel As LabelPrint, ByRef ErrMsg As String) As Boolean
        Dim OK As Boolean = False
        Dim _origDate As DateTime = New DateTime(1901, 1, 1)

        Try
            AppLogger.LogMsg(LogLevel.Debug, "QuataRen.Core.RenroVoCoreService._PrintLabel_Update:  Start")

            ' The parameter set is the same as the insert's, and @AssetID feeds the WHERE clause
            ' here instead of a column value.
            SqlCmd.Parameters.Clear()
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@AssetID", TheLabel.AssetId, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@AssetType", CInt(TheLabel.AssetType)))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField1Val", TheLabel.LabelField1Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField2Val", TheLabel.LabelField2Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField3Val", TheLabel.LabelField3Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField4Val", TheLabel.LabelField4Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField5Val", TheLabel.LabelField5Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LabelField6Val", TheLabel.LabelField6Val, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@PrinterIPAddress", TheLabel.PrinterIPAddress, 20, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@PrintLabel", TheLabel.PrintLabel))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@ReprintLabel", TheLabel.ReprintLabel))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@QtyToPrint", TheLabel.QtyToPrint))
            ' As in the insert, dates before the fallback are clamped on TheLabel itself before
            ' they are sent.
            If (TheLabel.OrigPrintDate < _origDate) Then TheLabel.OrigPrintDate = _origDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@OrigPrintDate", TheLabel.OrigPrintDate, False))
            If (TheLabel.TimeStamp < _origDate) Then TheLabel.TimeStamp = _origDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TimeStamp", TheLabel.TimeStamp, False))

            SqlCmd.CommandText = "UPDATE [dbo].[RFIDLabelPrint]" +
"    SET [AssetType] = @AssetType ,[LabelField1Val] = @LabelField1Val ,[LabelField2Val] = @LabelField2Val " +
 "      ,[LabelField3Val] = @LabelField3Val ,[LabelField4Val] = @LabelField4Val ,[LabelField5Val] = @LabelField5Val" +
       "       ,[LabelField6Val] = @LabelField6Val ,[PrinterIPAddress] = @PrinterIPAddress ,[PrintLabel] = @PrintLabel " +
   "       ,[ReprintLabel] = @ReprintLabel ,[QtyToPrint] = @QtyToPrint ,[OrigPrintDate] = @OrigPrintDate ,[TimeStamp] = @TimeStamp " +
" WHERE [AssetId] = @AssetId "

            Dim rc As Integer = 0
            ' The connection is opened only if needed and is not closed here, so the caller keeps
            ' ownership of it.
            If (SqlCmd.Connection.State <> ConnectionState.Open) Then
                SqlCmd.Connection.Open()
            End If

            rc = SqlCmd.ExecuteNonQuery()
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Update:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Update:  Result of ExecuteNonQuery  result:{0}", rc.ToString())
            ' When several rows share the AssetId, all of them are updated and rc counts each one.
            If (rc > 0) Then
                OK = True
            End If
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Update:  Finished Insert Of Print Label  result:{0}", OK.ToString())

        Catch ex As Exception
            OK = False
            ErrMsg = ex.Message
            AppLogger.LogMsg(LogLevel.Critical, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_Update: Obs: {0} - Ex: {1}", TheLabel.AssetId, ex.Message())
        End Try
        Return OK
    End Function

#End Region 'Update Methods


#Region "Delete Methods"

    ''' <summary>
    ''' Deletes every RFIDLabelPrint row with the given AssetId. On success ErrMsg is set to the
    ''' count, so 3 deleted rows gives "Success: 3". Zero matching rows returns False and leaves
    ''' ErrMsg as the caller passed it, while an exception replaces ErrMsg with its message.
    ''' </summary>
    Private Shared Function _PrintLabel_DeleteByAssetId(SqlCmd As SqlClient.SqlCommand, ByVal Asset_ID As String, ByRef ErrMsg As String) As Boolean
        Dim OK As Boolean = False
        Try
            AppLogger.LogMsg(LogLevel.Debug, "QuataRen.Core.RenroVoCoreService._PrintLabel_DeleteByAssetId:  Start")

            ' Clearing drops the many label parameters a previous insert or update on this command
            ' may have left, so only @AssetID remains.
            SqlCmd.Parameters.Clear()
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@AssetID", Asset_ID, 50, False))

            SqlCmd.CommandText = "DELETE FROM [dbo].[RFIDLabelPrint]" +
 "       WHERE [AssetId] = @AssetId "

            Dim rc As Integer = 0
            If (SqlCmd.Connection.State <> ConnectionState.Open) Then
                SqlCmd.Connection.Open()
            End If

            rc = SqlCmd.ExecuteNonQuery()
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_DeleteByAssetId:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_DeleteByAssetId:  Result of ExecuteNonQuery  result:{0}", rc.ToString())
            ' A positive count is the only success case, so deleting an AssetId that is already
            ' gone returns False.
            If (rc > 0) Then
                OK = True

                ErrMsg = "Success: " + rc.ToString
            End If
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_DeleteByAssetId:  Finished Insert Of Print Label  result:{0}", OK.ToString())

        Catch ex As Exception
            OK = False
            ErrMsg = ex.Message
            AppLogger.LogMsg(LogLevel.Critical, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._PrintLabel_DeleteByAssetId: Asset_ID: {0} - Ex: {1}", Asset_ID, ex.Message())
        End Try
        Return OK
    End Function


#End Region 'Delete Methods

#Region "Get Methods"
    ''' <summary>
    ''' Returns every RFIDLabelPrint row whose PrintLabel flag equals _PrintLabel. It uses the same
    ''' open, read and publish-on-success pattern as the asset loader. The list is replaced only
    ''' when every row maps, and failures are logged without setting ErrMsg.
    ''' </summary>
    Private Shared Function _PrintLabel_GetByPrintLabel(ByVal SqlConn As SqlConnection, ByVal _PrintLabel As Boolean, ByRef _PrintLabelLst As List(Of LabelPrint), ByRef ErrMsg As String) As Boolean
        Dim OK As Boolean = False

        Dim newObj As LabelPrint = Nothing
        Dim AllObj As List(Of LabelPrint) = Nothing
        Dim _origDate As New DateTime(1901, 1, 1)
        Using sqlCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT [RecordId] ,[AssetId] ,[AssetType] ,[LabelField1Val] ,[LabelField2Val] ,[LabelField3Val] " +
                                                                        "      ,[LabelField4Val] ,[LabelField5Val] ,[LabelField6Val] ,[PrinterIPAddress] ,[PrintLabel] " +
                                                                        "      ,[ReprintLabel] ,[QtyToPrint] ,[OrigPrintDate] ,[TimeStamp] " +
                                                                        "  FROM [dbo].[RFIDLabelPrint] " +
                                                                        " WHERE [PrintLabel] = @_PrintLabel ", SqlConn)
            ' A closed connection gets one open attempt, and if it stays closed the method returns
            ' False before querying.
            If SqlConn.State <> ConnectionState.Open Then OpenConnection(SqlConn, "")
            If SqlConn.State <> ConnectionState.Open Then Return OK

            Try
                sqlCmd.CommandText = "SELECT [RecordId] ,[AssetId] ,[AssetType] ,[LabelField1Val] ,[LabelField2Val] ,[LabelField3Val] " +
                                                                        "      ,[LabelField4Val] ,[LabelField5Val] ,[LabelField6Val] ,[PrinterIPAddress] ,[PrintLabel] " +
                                                                        "      ,[ReprintLabel] ,[QtyToPrint] ,[OrigPrintDate] ,[TimeStamp] " +
                                                                        "  FROM [dbo].[RFIDLabelPrint] " +
                                                                        " WHERE [PrintLabel] = @_PrintLabel "

                ' AddWithValue infers a bit parameter from the Boolean, so True matches rows
                ' stored as 1.
                sqlCmd.Parameters.AddWithValue("@_PrintLabel", _PrintLabel)     'add the parameter.
                AllObj = New List(Of LabelPrint)

                Using sqlRdr As SqlDataReader = sqlCmd.ExecuteReader
                    Try
                        Do While sqlRdr.Read
                            newObj = New LabelPrint

                            newObj.RecordId = SqlConnectionManager.GetIntegerValue(sqlRdr("RecordId"), 0)
                            ' A null AssetType reads as 1 and is narrowed with CShort. A value
                            ' outside the Short range throws and fails the whole read.
                            newObj.AssetType = CShort(SqlConnectionManager.GetIntegerValue(sqlRdr("AssetType"), 1))
                            newObj.AssetId = SqlConnectionManager.GetStringValue(sqlRdr("AssetId"), "", True)
                            newObj.LabelField1Val = SqlConnectionManager.GetStringValue(sqlRdr("LabelField1Val"), "", True)
                            newObj.LabelField2Val = SqlConnectionManager.GetStringValue(sqlRdr("LabelField2Val"), "", True)
                            newObj.LabelField3Val = SqlConnectionManager.GetStringValue(sqlRdr("LabelField3Val"), "", True)
                            newObj.LabelField4Val = SqlConnectionManager.GetStringValue(sqlRdr("LabelField4Val"), "", True)
                            newObj.LabelField5Val = SqlConnectionManager.GetStringValue(sqlRdr("LabelField5Val"), "", True)
                            newObj.LabelField6Val = SqlConnectionManager.GetStringValue(sqlRdr("LabelField6Val"), "", True)
                            newObj.PrinterIPAddress = SqlConnectionManager.GetStringValue(sqlRdr("PrinterIPAddress"), "", True)
                            ' Null PrintLabel and ReprintLabel values both read as False.
                            newObj.PrintLabel = SqlConnectionManager.GetBooleanValue(sqlRdr("PrintLabel"), False)
                            newObj.ReprintLabel = SqlConnectionManager.GetBooleanValue(sqlRdr("ReprintLabel"), False)
                            ' A null QtyToPrint reads as 1, not 0.
                            newObj.QtyToPrint = SqlConnectionManager.GetIntegerValue(sqlRdr("QtyToPrint"), 1)
                            ' Null dates read as the 1901 fallback, the same value the insert and
                            ' update clamp to.
                            newObj.OrigPrintDate = SqlConnectionManager.GetDateValue(sqlRdr("OrigPrintDate"), _origDate)
                            newObj.TimeStamp = SqlConnectionManager.GetDateValue(sqlRdr("TimeStamp"), _origDate)

                            AllObj.Add(newObj)
                        Loop
                        ' The list is handed over only after the last row is read, so a failure
                        ' part way through leaves _PrintLabelLst untouched.
                        _PrintLabelLst = AllObj
                        OK = True
                    Catch ex As Exception
                        ' Mapping errors, including a CShort overflow, land here and leave OK
                        ' False.
                        AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._PrintLabel_GetByPrintLabel.UsingSqlRdr Error = {0}", ex.Message + vbNewLine + ex.ToString)
                    End Try
                End Using
            Catch ex As Exception
                AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._PrintLabel_GetByPrintLabel.UsingSqlCmd Error = {0}", ex.Message + vbNewLine + ex.ToString)
            End Try
        End Using

        ' OK is True only when both the query and every row mapping completed.
        Return OK
    End Function


#End Region 'Get Methods

#End Region 'RFIDLabelPrint


End Class
