' Reads and writes rows of the [dbo].[AssetMaster] table for RenroVoCoreService, converting
' between table columns and Asset objects. _Asset_UpdateReprint writes the columns of one Asset
' back through a SqlCommand supplied by the caller, keyed by AssetID. _Asset_GetByAssetId and
' _Asset_GetByStatus select the same column set and map it into Asset objects, with fixed defaults
' for null values. All three return a Boolean for success, and two of them also put failure text
' in ErrMsg. Each opens its connection when it is not already open but never closes it, so the
' caller owns the connection's lifetime. The date 1 January 1901 is used on both sides: the reads
' substitute it for null dates and the update raises earlier dates to it.
Imports System.Data.SqlClient
Imports RenleTro.Data.SqlConnectionManager
Imports RenleTro.Logger
Imports RenleTro.Logger.AppLogger
Imports RenleTro.Utility.StringTools
Imports RenleTro.Utility.EventLogging
Imports RenleTro.QuataRen.Core

Partial Public Class RenroVoCoreService
    Implements ICoreService


#Region "Private Methods"


#Region "Assets"

    ''' <summary>
    ''' Overwrites the columns of the AssetMaster row whose AssetID matches TheAsset.AssetId, using
    ''' the command and connection the caller passes in. Returns True only when ExecuteNonQuery
    ''' reports at least one affected row. An AssetId with no matching row therefore yields False
    ''' with ErrMsg left unchanged, while an exception yields False with ErrMsg set to the exception
    ''' message.
    ''' </summary>
    Private Shared Function _Asset_UpdateReprint(SqlCmd As SqlCommand, ByVal TheAsset As Asset, ByRef ErrMsg As String) As Boolean
        Dim RetVal As Boolean = False
        ' Floor date for LoadDate and CompleteDate. An unset VB Date is 1/1/0001, which is below
        ' it and is replaced before those parameters are built.
        Dim Arbitrary As Date = #1/1/1901#

        Try
            LogMsg(LogLevel.DEBUG, "QuataRen.Core.RenroVoCoreService._Asset_UpdateReprint:  Start")


            ' The command may arrive carrying parameters from earlier use, so clearing first keeps
            ' each @name bound exactly once for this statement.
            SqlCmd.Parameters.Clear()

            ' @AssetID is used only by the WHERE clause and is not among the SET columns, so the
            ' update never changes an asset's ID or its RecordId.
            SqlCmd.Parameters.Add(AsSqlParameter("@AssetID", TheAsset.AssetId, 50, False))
            ' The TagType enum is stored as its string form via Asset.TagTypeToString, the
            ' counterpart of TagTypeFromString used when reading.
            SqlCmd.Parameters.Add(AsSqlParameter("@TagType", Asset.TagTypeToString(TheAsset.TagType), 10, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@TagFilterValue", CInt(TheAsset.TagFilterValue)))
            SqlCmd.Parameters.Add(AsSqlParameter("@RFIDEPC", TheAsset.RFIDEPC, 60, False))
            SqlCmd.Parameters.Add(AsSqlParameter("@RFIDTID", TheAsset.RFIDTID, 60, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@CreateDate", TheAsset.CreateDate, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@LastSeenStation", TheAsset.LastSeenStation, 50, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@LastSeen", TheAsset.LastSeen, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@Location", TheAsset.Location, 50, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@Description", TheAsset.Description, 1000, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@Notes", TheAsset.Notes, 1000, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@Status", TheAsset.Status, 20, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@HN", TheAsset.HN, 11, True))
            'Timeline
            If (TheAsset.LoadDate) < Arbitrary Then
                ' The clamped value is written back into TheAsset itself. Asset is a reference
                ' type, so the caller sees the change: an unset 1/1/0001 becomes 1/1/1901 both in
                ' the row and in the object.
                TheAsset.LoadDate = Arbitrary
            End If
            SqlCmd.Parameters.Add(AsSqlParameter("@LoadDate", TheAsset.LoadDate, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@LoadNumber", TheAsset.LoadNumber, 20, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@LoadStatus", TheAsset.LoadStatus, 20, True))
            If (TheAsset.CompleteDate) < Arbitrary Then
                ' Same clamp for CompleteDate, also written back into the caller's object.
                TheAsset.CompleteDate = Arbitrary
            End If
            SqlCmd.Parameters.Add(AsSqlParameter("@CompleteDate", TheAsset.CompleteDate, False))
            SqlCmd.Parameters.Add(AsSqlParameter("@TimeStamp", TheAsset.TimeStamp, True))
            'Extra
            SqlCmd.Parameters.Add(AsSqlParameter("@Field1Name", TheAsset.Field1Name, 50, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@Field1Value", TheAsset.Field1Value, 100, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@Field2Name", TheAsset.Field2Name, 50, True))
            SqlCmd.Parameters.Add(AsSqlParameter("@Field2Value", TheAsset.Field2Value, 100, True))


            ' Every SET column is assigned unconditionally, so any property left at its default on
            ' TheAsset overwrites what the row held.
            SqlCmd.CommandText = ("UPDATE [dbo].[AssetMaster]" _
                    & " SET [RFIDEPC] = @RFIDEPC" _
                    & " ,[RFIDTID] = @RFIDTID" _
                    & " ,[TagFilterValue] = @TagFilterValue" _
                    & " ,[TagType] = @TagType" _
                    & "    ,[CreateDate] = @CreateDate" _
                    & " ,[LastSeenStation] = @LastSeenStation" _
                    & " ,[LastSeen] = @LastSeen" _
                    & "    ,[Location] = @Location" _
                    & " ,[Description] = @Description" _
                    & " ,[Notes] = @Notes" _
                    & " ,[Status] = @Status" _
                    & " ,[HN] = @HN" _
                    & "    ,[LoadDate] = @LoadDate" _
                    & " ,[LoadNumber] = @LoadNumber" _
                    & " ,[LoadStatus] = @LoadStatus" _
                    & "   ,[CompleteDate] = @CompleteDate" _
                    & " ,[TimeStamp] = @TimeStamp" _
                    & " ,[Field1Name] = @Field1Name" _
                    & " ,[Field1Value] = @Field1Value" _
                    & " ,[Field2Name] = @Field2Name " _
                    & " ,[Field2Value] = @Field2Value " _
                    & " WHERE [AssetID] = @AssetId ")


            Dim Result As Integer = 0

            ' Opens the command's connection only when it is not already open. This method does
            ' not close it afterwards.
            If SqlCmd.Connection.State <> ConnectionState.Open Then
                SqlCmd.Connection.Open()
            End If

            ' ExecuteNonQuery returns the number of rows the UPDATE affected, which is 0 when no
            ' row has this AssetID.
            Result = SqlCmd.ExecuteNonQuery()
            ' The logged value is the SQL statement text, not a result, and it does not include
            ' the parameter values.
            LogMsgUncond(LogLevel.DEBUG, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_UpdateReprint:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            LogMsgUncond(LogLevel.DEBUG, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_UpdateReprint:  Result of ExecuteNonQuery  result:{0}", Result.ToString)

            ' Any positive count is success, so an AssetID shared by two rows updates both and
            ' still returns True.
            If Result > 0 Then
                RetVal = True
            End If

            LogMsgUncond(LogLevel.DEBUG, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_UpdateReprint:  Finished Update of Asset  result:{0}", RetVal.ToString)

        Catch ex As Exception
            ' Failures from building parameters, opening the connection or executing all land
            ' here. By then TheAsset may already have had its dates clamped.
            RetVal = False
            ErrMsg = ex.Message
            LogMsg(LogLevel.ERRROR, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._Asset_UpdateReprint: Obs: {0} - Ex: {1}", TheAsset.AssetId, ex.Message)
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Loads the AssetMaster row whose AssetID equals _AssetId into _Asset. Returns True whenever
    ''' the query and the reading succeed, including when no row matches. In that case _Asset
    ''' becomes an Asset still carrying the NotFound error from its constructor, so callers must
    ''' check the Asset's error state as well as the return value.
    ''' </summary>
    Private Shared Function _Asset_GetByAssetId(SqlConn As SqlConnection, ByVal _AssetId As String, ByRef _Asset As Asset, ByRef ErrMsg As String) As Boolean
        Dim RetVal As Boolean = False
        Dim _Inv As Asset = Nothing
        Dim Arbitrary As Date = #1/1/1901#

        ' The SQL given to the constructor is the same as the text assigned again inside the Try.
        ' End Using disposes the command but not the connection.
        Using SqlCmd As New SqlCommand("SELECT [RecordId] " _
                & ",[RFIDEPC]" _
                & " ,[RFIDTID]" _
                & " ,[TagFilterValue]" _
                & " ,[TagType]" _
                & " ,[AssetID]" _
                & " ,[CreateDate]" _
                 & "       ,[LastSeenStation]" _
                & " ,[LastSeen]" _
                & " ,[Location]" _
                & " ,[Description]" _
                & " ,[Notes]" _
                 & "       ,[Status]" _
                & " ,[HN]" _
                & " ,[LoadDate]" _
                 & "       ,[LoadNumber]" _
                     & " ,[LoadStatus]" _
                    & " ,[CompleteDate]" _
                & " ,[TimeStamp]" _
                & " ,[Field1Name]" _
                & " ,[Field1Value]" _
                      & " ,[Field2Name]" _
                      & " ,[Field2Value]" _
                  & "   FROM [dbo].[AssetMaster] " _
                  & "  WHERE [AssetID] =  @AssetId ", SqlConn)

            ' OpenConnection is called outside the Try blocks, so anything it throws propagates to
            ' the caller. The state is checked again afterwards rather than relying on the call.
            If SqlConn.State <> ConnectionState.Open Then
                OpenConnection(SqlConn, "")
            End If

            If SqlConn.State = ConnectionState.Open Then

                Try
                    SqlCmd.CommandText = "SELECT [RecordId] " _
                        & ",[RFIDEPC]" _
                        & " ,[RFIDTID]" _
                        & " ,[TagFilterValue]" _
                        & " ,[TagType]" _
                        & " ,[AssetID]" _
                        & " ,[CreateDate]" _
                         & "       ,[LastSeenStation]" _
                        & " ,[LastSeen]" _
                        & " ,[Location]" _
                        & " ,[Description]" _
                        & " ,[Notes]" _
                         & "       ,[Status]" _
                        & " ,[HN]" _
                        & " ,[LoadDate]" _
                         & "       ,[LoadNumber]" _
                     & " ,[LoadStatus]" _
                    & " ,[CompleteDate]" _
                        & " ,[TimeStamp]" _
                        & " ,[Field1Name]" _
                        & " ,[Field1Value]" _
                      & " ,[Field2Name]" _
                      & " ,[Field2Value]" _
                  & "   FROM [dbo].[AssetMaster] " _
                  & "  WHERE [AssetID] =  @AssetId "

                    ' The AssetId is bound as a parameter, never concatenated into the SQL.
                    ' AddWithValue infers the parameter type from the String value.
                    SqlCmd.Parameters.AddWithValue("@AssetId", _AssetId)
                    LogMsg(LogLevel.DEBUG, "RenroVoCoreService._Asset_GetByAssetId.AssetId = {0}", _AssetId)

                    Using SqlRdr As SqlDataReader = SqlCmd.ExecuteReader
                        Try
                            ' The result object starts with the NotFound error already set, and
                            ' only a row being read clears it; that is how a missing asset is
                            ' signalled.
                            _Inv = New Asset(ErrorCode.NotFound, "Not Found")

                            ' Each row overwrites the same object, so if several rows share the
                            ' AssetID the caller gets the last one read.
                            Do While SqlRdr.Read()
                                ' Null columns fall back to the second argument: 0 for RecordId,
                                ' "Unknown" for RFIDEPC, 1 for TagFilterValue and 1/1/1901 for
                                ' every date.
                                _Inv.RecordId = GetIntegerValue(SqlRdr("RecordId"), 0)

                                _Inv.RFIDEPC = GetStringValue(SqlRdr("RFIDEPC"), "Unknown", True)
                                _Inv.RFIDTID = GetStringValue(SqlRdr("RFIDTID"), "", True)
                                ' CShort narrows the integer. A stored value above 32767, such as
                                ' 40000, raises an OverflowException; the inner Catch handles it
                                ' and the method returns False.
                                _Inv.TagFilterValue = CShort(GetIntegerValue(SqlRdr("TagFilterValue"), 1))
                                ' TagType is read as text and turned back into the enum by
                                ' Asset.TagTypeFromString, mirroring TagTypeToString in the
                                ' update.
                                _Inv.TagType = Asset.TagTypeFromString(GetStringValue(SqlRdr("TagType"), "Unknown", True))
                                _Inv.AssetId = GetStringValue(SqlRdr("AssetId"), "Unknown", False)
                                _Inv.CreateDate = GetDateValue(SqlRdr("CreateDate"), Arbitrary)


                                _Inv.LastSeenStation = GetStringValue(SqlRdr("LastSeenStation"), "", True)
                                _Inv.LastSeen = GetDateValue(SqlRdr("LastSeen"), Arbitrary)
                                _Inv.Location = GetStringValue(SqlRdr("Location"), "", True)
                                _Inv.Description = GetStringValue(SqlRdr("Description"), "", True)
                                _Inv.Notes = GetStringValue(SqlRdr("Notes"), "", True)
                                _Inv.Status = GetStringValue(SqlRdr("Status"), "", True)
                                _Inv.HN = GetStringValue(SqlRdr("HN"), "Unknown", False)
                                _Inv.LoadDate = GetDateValue(SqlRdr("LoadDate"), Arbitrary)
                                _Inv.LoadNumber = GetStringValue(SqlRdr("LoadNumber"), "", True)
                                _Inv.LoadStatus = GetStringValue(SqlRdr("LoadStatus"), "", True)
                                _Inv.CompleteDate = GetDateValue(SqlRdr("CompleteDate"), Arbitrary)
                                _Inv.TimeStamp = GetDateValue(SqlRdr("TimeStamp"), Arbitrary)
                                _Inv.Field1Name = GetStringValue(SqlRdr("Field1Name"), "", True)
                                _Inv.Field1Value = GetStringValue(SqlRdr("Field1Value"), "", True)
                                _Inv.Field2Name = GetStringValue(SqlRdr("Field2Name"), "", True)
                                _Inv.Field2Value = GetStringValue(SqlRdr("Field2Value"), "", True)


                                ' Clears the NotFound error set at construction, now that a row
                                ' has supplied the data.
                                _Inv.ClearError()
                            Loop

                            If _Inv Is Nothing Then
                                _Asset.SetError(ErrorCode.NotFound, "No Asset Found for: " & _AssetId)
                            Else
                                ' _Asset is replaced with the new object rather than filled in, so
                                ' any Asset the caller passed in is not modified.
                                _Asset = _Inv
                            End If
                            ' Set only after the reader loop finishes, so an exception during
                            ' reading leaves RetVal False.
                            RetVal = True
                        Catch ex As Exception
                            ' ErrMsg receives only the message; the full exception text goes to
                            ' the WARNING log.
                            ErrMsg = ex.Message
                            LogMsg(LogLevel.WARNING, "RenroVoCoreService._Asset_GetByAssetId.UsingSqlRdr Error = {0}",
                                   ex.Message & ControlChars.NewLine & ex.ToString)
                        End Try
                    End Using
                Catch ex As Exception
                    ErrMsg = ex.Message
                    LogMsg(LogLevel.WARNING, "RenroVoCoreService._Asset_GetByAssetId.UsingSqlCmd Error = {0}",
                                   ex.Message & ControlChars.NewLine & ex.ToString)
                End Try
            Else
                ' Reached when the connection is still not open. No query runs and _Asset is left
                ' as passed.
                RetVal = False
                ErrMsg = "Database connection Open Failed."
            End If
        End Using

        Return RetVal
    End Function


    ''' <summary>
    ''' Loads every AssetMaster row whose Status equals _Status into a new list. An empty match
    ''' still returns True with an empty list. On any failure, _AssetLst is left as the caller
    ''' passed it and RetVal is False. Unlike _Asset_GetByAssetId, ErrMsg is never set, so the DEBUG
    ''' log holds the only record of the cause.
    ''' </summary>
    Private Shared Function _Asset_GetByStatus(SqlConn As SqlConnection, ByVal _Status As String, ByRef _AssetLst As List(Of Asset), ByRef ErrMsg As String) As Boolean
        Dim RetVal As Boolean = False
        Dim _Asset As Asset = Nothing
        Dim _AssetLstLocal As List(Of Asset) = Nothing
        Dim Arbitrary As Date = #1/1/1901#

        ' The SELECT names [recordId] in lower case while the reader asks for "RecordId".
        ' SqlDataReader's name lookup falls back to a case-insensitive match, so the column is
        ' still found.
        Using SqlCmd As New SqlCommand("SELECT [recordId] " _
                & ",[RFIDEPC]" _
                & " ,[RFIDTID]" _
                & " ,[TagFilterValue]" _
                & " ,[TagType]" _
                & " ,[AssetID]" _
                & " ,[CreateDate]" _
                 & "       ,[LastSeenStation]" _
                & " ,[LastSeen]" _
                & " ,[Location]" _
                & " ,[Description]" _
                & " ,[Notes]" _
                 & "       ,[Status]" _
                & " ,[HN]" _
                & " ,[LoadDate]" _
                 & "       ,[LoadNumber]" _
                      & " ,[LoadStatus]" _
                    & " ,[CompleteDate]" _
                & " ,[TimeStamp]" _
                & " ,[Field1Name]" _
                & " ,[Field1Value]" _
                      & " ,[Field2Name]" _
                      & " ,[Field2Value]" _
                  & "   FROM [dbo].[AssetMaster] " _
                  & "  WHERE [Status] =  @Status ", SqlConn)

            If SqlConn.State <> ConnectionState.Open Then
                OpenConnection(SqlConn, "")
            End If

            ' If the connection cannot be opened, the method returns False with nothing logged and
            ' ErrMsg untouched.
            If SqlConn.State = ConnectionState.Open Then

                Try
                    SqlCmd.CommandText = "SELECT [recordId] " _
                        & ",[RFIDEPC]" _
                        & " ,[RFIDTID]" _
                        & " ,[TagFilterValue]" _
                        & " ,[TagType]" _
                        & " ,[AssetID]" _
                        & " ,[CreateDate]" _
                         & "       ,[LastSeenStation]" _
                        & " ,[LastSeen]" _
                        & " ,[Location]" _
                        & " ,[Description]" _
                        & " ,[Notes]" _
                         & "       ,[Status]" _
                        & " ,[HN]" _
                        & " ,[LoadDate]" _
                         & "       ,[LoadNumber]" _
                     & " ,[LoadStatus]" _
                    & " ,[CompleteDate]" _
                        & " ,[TimeStamp]" _
                        & " ,[Field1Name]" _
                        & " ,[Field1Value]" _
                      & " ,[Field2Name]" _
                      & " ,[Field2Value]" _
                  & "   FROM [dbo].[AssetMaster] " _
                  & "  WHERE [Status] =  @Status "

                    SqlCmd.Parameters.AddWithValue("@Status", _Status)
                    ' Rows are collected in a local list that is handed to _AssetLst only after
                    ' reading completes, so a failure part-way never exposes a partial list.
                    _AssetLstLocal = New List(Of Asset)
                    Using SqlRdr As SqlDataReader = SqlCmd.ExecuteReader
                        Try

                            Do While SqlRdr.Read()
                                ' A fresh Asset is created for each row, keeping list entries
                                ' independent; the column defaults match those in
                                ' _Asset_GetByAssetId.
                                _Asset = New Asset()

                                _Asset.RecordId = GetIntegerValue(SqlRdr("RecordId"), 0)

                                _Asset.RFIDEPC = GetStringValue(SqlRdr("RFIDEPC"), "Unknown", True)
                                _Asset.RFIDTID = GetStringValue(SqlRdr("RFIDTID"), "", True)
                                ' Same CShort narrowing as in the single lookup: an out-of-range
                                ' value throws, and the whole call returns False instead of
                                ' skipping that row.
                                _Asset.TagFilterValue = CShort(GetIntegerValue(SqlRdr("TagFilterValue"), 1))
                                _Asset.TagType = Asset.TagTypeFromString(GetStringValue(SqlRdr("TagType"), "Unknown", True))
                                _Asset.AssetId = GetStringValue(SqlRdr("AssetId"), "Unknown", False)
                                _Asset.CreateDate = GetDateValue(SqlRdr("CreateDate"), Arbitrary)


                                _Asset.LastSeenStation = GetStringValue(SqlRdr("LastSeenStation"), "", True)
                                _Asset.LastSeen = GetDateValue(SqlRdr("LastSeen"), Arbitrary)
                                _Asset.Location = GetStringValue(SqlRdr("Location"), "", True)
                                _Asset.Description = GetStringValue(SqlRdr("Description"), "", True)
                                _Asset.Notes = GetStringValue(SqlRdr("Notes"), "", True)
                                _Asset.Status = GetStringValue(SqlRdr("Status"), "", True)
                                _Asset.HN = GetStringValue(SqlRdr("HN"), "Unknown", False)
                                _Asset.LoadDate = GetDateValue(SqlRdr("LoadDate"), Arbitrary)
                                _Asset.LoadNumber = GetStringValue(SqlRdr("LoadNumber"), "", True)
                                _Asset.LoadStatus = GetStringValue(SqlRdr("LoadStatus"), "", True)
                                _Asset.CompleteDate = GetDateValue(SqlRdr("CompleteDate"), Arbitrary)
                                _Asset.TimeStamp = GetDateValue(SqlRdr("TimeStamp"), Arbitrary)
                                _Asset.Field1Name = GetStringValue(SqlRdr("Field1Name"), "", True)
                                _Asset.Field1Value = GetStringValue(SqlRdr("Field1Value"), "", True)
                                _Asset.Field2Name = GetStringValue(SqlRdr("Field2Name"), "", True)
                                _Asset.Field2Value = GetStringValue(SqlRdr("Field2Value"), "", True)

                                _AssetLstLocal.Add(_Asset)
                            Loop

                            _AssetLst = _AssetLstLocal
                            RetVal = True
                        Catch ex As Exception
                            ' Reader failures, such as a conversion error in one row, are logged
                            ' at DEBUG level only and leave ErrMsg unchanged.
                            LogMsg(LogLevel.DEBUG, "RenroVoCoreService._Asset_GetByStatus.UsingSqlRdr Error = {0}",
                                ex.Message & ControlChars.NewLine & ex.ToString)
                        End Try
                    End Using
                Catch ex As Exception
                    ' Catches failures from ExecuteReader itself, such as a lost connection, with
                    ' the same DEBUG-only handling.
                    LogMsg(LogLevel.DEBUG, "RenroVoCoreService._Asset_GetByStatus.UsingSqlCmd Error = {0}",
                                ex.Message & ControlChars.NewLine & ex.ToString)
                End Try
            End If
        End Using

        Return RetVal
    End Function

#End Region 'Asset

#End Region


End Class
