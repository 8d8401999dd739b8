' Reads the ObservationLog rows for one station into RFIDTagReadInfo objects, and writes single
' rows to the ObservationLog and AssetMaster tables through SqlClient objects the caller supplies.
' The read method takes a connection and builds its own command. The three write methods are
' Shared and take an existing SqlCommand; each call clears its parameters and replaces its
' CommandText, so one command can be reused across writes. Every method returns a Boolean, catches
' and logs any exception instead of rethrowing, and the writers also pass the exception message
' back through ErrMsg. Some dates earlier than 1 January 1901 are replaced before binding, either
' with that date or with the current time.
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports RenroVo.QuataRen.TagStructure
Imports RenleTro.Logger
Imports RenleTro.Data
Imports Westwind.Utilities
Imports RenleTro.QuataRen.Core
Imports System.ServiceProcess
Imports RenleTro

Partial Public Class RenroVoCoreService
    Implements ICoreService

#Region " Private  Read Methods "


    ''' <summary>
    ''' Get Data from ObservationLog local database by station name
    ''' </summary>
    ''' <param name="Station">Station name passed as a query parameter</param>
    ''' <param name="RFIDTagReadInfoList">A List of TagInfo that will be loaded with the Data</param>
    Private Function _GetRFIDTagObsvInfoByStation(ByVal SqlConn As SqlClient.SqlConnection, Station As String, ByRef RFIDTagReadInfoList As List(Of RFIDTagReadInfo)
                                       ) As Boolean

        ' The result starts False and is set True only inside the read loop. A station with no
        ' rows returns False with an empty list, and three matching rows return True with a list
        ' of three.
        _GetRFIDTagObsvInfoByStation = False
        ' This runs before the Try, so the ByRef list is replaced with a fresh empty list on every
        ' call, even one that fails. Any list the caller passed in is discarded, and the caller
        ' never gets Nothing back.
        RFIDTagReadInfoList = New List(Of RFIDTagReadInfo)

        Try

            ' The command is made from the caller's connection and disposed here, but the
            ' connection is neither opened nor closed. ExecuteReader needs it already open; if it
            ' is not, the exception lands in the Catch and the method returns False with an empty
            ' list.
            Using SqlCmd As SqlClient.SqlCommand = SqlConn.CreateCommand()

                ' There is no ORDER BY, so the list comes back in whatever order the database
                ' returns the matching rows.
                SqlCmd.CommandText = "SELECT [RecordId] " & ",[ObservationTime] " &
                                     ",[RFIDEPC] " & ",[RFIDTID] " &
                                     ",[HN] " & ",[Location] " &
                                     ",[Status]         ,[StationName] " &
                                     ",[Portal] " & ",[Antenna] " &
                                     ",[ObsType] " & ",[UserId] " &
                                     ",[ErrorCode] " & ",[Code1]  " &
                                     " FROM [ObservationLog]  " &
                                     " WHERE [StationName] = @StationName "

                ' The station name is bound as a parameter, so its text is never concatenated into
                ' the SQL.
                SqlCmd.Parameters.AddWithValue("@StationName", Station)

                ' The reader is disposed at its End Using, before control returns to the caller
                ' who still holds the connection.
                Using SqlRdr As SqlClient.SqlDataReader = SqlCmd.ExecuteReader

                    Do While SqlRdr.Read()

                        ' A new object is made for each row, so list entries share no state.
                        Dim obs As New RFIDTagReadInfo

                        ' Each SqlConnectionManager getter gets a per-column fallback as its
                        ' second argument: 1/1/1900 for the time, "Unknown" for EPC, HN and
                        ' StationName, -1 for Antenna and ErrorCode, "U" for ObsType, and an empty
                        ' string for the rest.
                        obs.ObservationTime = SqlConnectionManager.GetDateValue(SqlRdr("ObservationTime"), #1/1/1900#)
                        obs.EPCData = SqlConnectionManager.GetStringValue(SqlRdr("RFIDEPC"), "Unknown", True)
                        obs.SerializedTID = SqlConnectionManager.GetStringValue(SqlRdr("RFIDTID"), "", True)
                        obs.HN = SqlConnectionManager.GetStringValue(SqlRdr("HN"), "Unknown", False)
                        obs.Location = SqlConnectionManager.GetStringValue(SqlRdr("Location"), "", False)
                        obs.Status = SqlConnectionManager.GetStringValue(SqlRdr("Status"), "", True)
                        obs.Portal = SqlConnectionManager.GetStringValue(SqlRdr("Portal"), "", True)
                        obs.StationName = SqlConnectionManager.GetStringValue(SqlRdr("StationName"), "Unknown", True)
                        obs.Antenna = SqlConnectionManager.GetIntegerValue(SqlRdr("Antenna"), -1)
                        ' ObsType is stored as text and passed to SetObsType rather than assigned,
                        ' so the mapping from text to type is left to RFIDTagReadInfo.
                        obs.SetObsType(SqlConnectionManager.GetStringValue(SqlRdr("ObsType"), "U", True))
                        obs.UserId = SqlConnectionManager.GetStringValue(SqlRdr("UserId"), "", False)
                        obs.ErrorCode = SqlConnectionManager.GetIntegerValue(SqlRdr("ErrorCode"), -1)
                        obs.Code1 = SqlConnectionManager.GetStringValue(SqlRdr("Code1"), "", True)

                        RFIDTagReadInfoList.Add(obs)

                        ' This runs on every row, not just the first; the result turns True as
                        ' soon as one row has been added.
                        _GetRFIDTagObsvInfoByStation = True

                    Loop

                End Using

            End Using

        Catch expException As Exception

            ' Only the message is logged, at Warning level. If the failure comes after some rows
            ' were read, the method still returns True with the rows added so far, because neither
            ' the result nor the list is reset here.
            AppLogger.LogMsg(LogLevel.Warning, "RenroVoCoreService._GetRFIDTagReadInfo - Exception: {0}", expException.Message)

        End Try

    End Function

#End Region

#Region " Shared Private Write Methods "


    ''' <summary>
    ''' Insert  QuataRen Observation into ObservationLog table of local database
    ''' </summary>
    Private Shared Function _ObservationLog_Insert(ByVal SqlCmd As SqlClient.SqlCommand, ByVal Obs As Observation, ByRef ErrMsg As String
    ) As Boolean

        ' Observation times earlier than this cutoff are treated as unset and replaced with the
        ' current time below.
        Dim datResetDate As New Date(1901, 1, 1)
        _ObservationLog_Insert = False

        Dim TagStruct As QuataRen96 = Nothing

        Try

            AppLogger.LogMsg(LogLevel.Trace, "QuataRen.Core.RenroVoCoreService._ObservationLog_Insert:  Start")

            ' The caller supplies and reuses the command, so any parameters left from an earlier
            ' use must be removed before the new set is added.
            SqlCmd.Parameters.Clear()

            ' HN and Location are taken from the decoded EPC, not from the observation's own
            ' fields, and Location is the decoded plant number as text. Any exception from the
            ' decode, or from reading its result, is caught below and becomes a False return.
            TagStruct = QuataRen96.TryConvertTagHexToQuataRen96(Obs.EPCData)

            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@HN", TagStruct.HN, 11, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Location", TagStruct.PlantNum.ToString(), 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Status", Obs.Status, 20, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@StationName", Obs.StationName, 20, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Portal", Obs.Portal, 18, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Antenna", Obs.Antenna))
            ' ObsType is written as the text from Observation.ObservationTypeToString; this is the
            ' column the read method above passes to SetObsType.
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@ObsType", Observation.ObservationTypeToString(Obs.ObsType), 5, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@UserId", Obs.UserId, 10, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@ErrorCode", Obs.ErrorCode))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Code1", Obs.Code1, 30, True))
            ' A time of 1/1/1900 (the read method's fallback) is below the 1/1/1901 cutoff, so Now
            ' is bound instead. A time on or after the cutoff is bound unchanged.
            If IsDBNull(Obs.ObservationTime) OrElse (Obs.ObservationTime < datResetDate) Then
                SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@ObservationTime", Now, False))
            Else
                SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@ObservationTime", Obs.ObservationTime, False))
            End If

            ' The raw EPC text is stored next to the HN and plant number decoded from it, so the
            ' row keeps the tag value it came from.
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@RFIDEPC", Obs.EPCData, 60, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@RFIDTID", Obs.SerializedTID, 60, True))

            SqlCmd.CommandText = "INSERT INTO [ObservationLog] ( [ObservationTime], [RFIDEPC], [RFIDTID], " &
                                 "[HN], [Location], [Status], [StationName], [Portal], " &
                                 "[Antenna], [ObsType], [UserId], [ErrorCode], [Code1] ) " &
                                 "VALUES ( @ObservationTime, @RFIDEPC, @RFIDTID, @HN, @Location, " &
                                 "@Status, @StationName, @Portal, @Antenna, @ObsType, @UserId, @ErrorCode, @Code1 )"

            Dim lngRowsAffected As Integer = 0

            ' The connection is opened only if it is not already open, and it is left open
            ' afterwards, so closing it stays with whoever owns the command.
            If SqlCmd.Connection.State <> ConnectionState.Open Then SqlCmd.Connection.Open()
            lngRowsAffected = SqlCmd.ExecuteNonQuery()

            ' These trace lines come after ExecuteNonQuery, so they never appear when the insert
            ' throws; the Catch logs instead.
            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._ObservationLog_Insert:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._ObservationLog_Insert:  Result of ExecuteNonQuery  result:{0}", lngRowsAffected.ToString())

            ' Success depends only on the affected-row count. ErrMsg is set only in the Catch, so
            ' a False result without an exception leaves ErrMsg as the caller passed it.
            If (lngRowsAffected > 0) Then
                _ObservationLog_Insert = True
            End If

            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._ObservationLog_Insert:  Finished Insert Of Observation  result:{0}", _ObservationLog_Insert.ToString())

        Catch expException As Exception
            _ObservationLog_Insert = False
            ErrMsg = expException.Message
            ' Obs.ToString() is called inside the handler, so the logged text depends on how
            ' Observation formats itself.
            AppLogger.LogMsg(LogLevel.Error, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._ObservationLog_Insert: Obs: {0} - Ex: {1}", Obs.ToString(), expException.Message)

        End Try

    End Function

    ''' <summary>
    ''' Inserts one AssetMaster row from an Asset, following the same steps as the observation
    ''' insert: clear parameters, bind, open if needed, execute, and return True only when a row was
    ''' affected.
    ''' </summary>
    Private Shared Function _Asset_Insert(ByVal SqlCmd As SqlClient.SqlCommand, ByVal TheAsset As Asset, ByRef ErrMsg As String
    ) As Boolean

        _Asset_Insert = False
        ' This is the same cutoff as the observation insert, but here most early dates are raised
        ' to the cutoff rather than replaced by Now.
        Dim datResetDate = New DateTime(1901, 1, 1)

        Try

            AppLogger.LogMsg(LogLevel.Trace, "QuataRen.Core.RenroVoCoreService._Asset_Insert:  Start")

            SqlCmd.Parameters.Clear()

            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TagType", TheAsset.TagType.ToString, 10, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@AssetID", TheAsset.AssetId, 50, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TagFilterValue", TheAsset.TagFilterValue))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@RFIDEPC", TheAsset.RFIDEPC, 60, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@RFIDTID", TheAsset.RFIDTID, 60, True))
            ' Early dates are written back onto TheAsset's properties before binding, so the call
            ' changes the asset, not just the bound value. For example, a CreateDate of 1/1/0001
            ' becomes 1/1/1901 on TheAsset and in the inserted row.
            If TheAsset.CreateDate < datResetDate Then TheAsset.CreateDate = datResetDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@CreateDate", TheAsset.CreateDate, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LastSeenStation", TheAsset.LastSeenStation, 50, True))
            If TheAsset.LastSeen < datResetDate Then TheAsset.LastSeen = datResetDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LastSeen", TheAsset.LastSeen, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Location", TheAsset.Location, 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Description", TheAsset.Description, 1000, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Notes", TheAsset.Notes, 1000, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Status", TheAsset.Status, 20, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@HN", TheAsset.HN, 11, True))
            If TheAsset.LoadDate < datResetDate Then TheAsset.LoadDate = datResetDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LoadDate", TheAsset.LoadDate, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LoadNumber", TheAsset.LoadNumber, 20, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LoadStatus", TheAsset.LoadStatus, 20, True))
            If TheAsset.CompleteDate < datResetDate Then TheAsset.CompleteDate = datResetDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@CompleteDate", TheAsset.CompleteDate, True))
            ' TimeStamp is the one date that falls back to the current time instead of the cutoff,
            ' so an unset TimeStamp records when the insert ran.
            If TheAsset.TimeStamp < datResetDate Then TheAsset.TimeStamp = Now
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TimeStamp", TheAsset.TimeStamp, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field1Name", TheAsset.Field1Name, 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field1Value", TheAsset.Field1Value, 100, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field2Name", TheAsset.Field2Name, 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field2Value", TheAsset.Field2Value, 100, True))
            ' Columns and VALUES are matched by position. Adding a column means adding it at the
            ' same place in both lists and binding a matching parameter above.
            SqlCmd.CommandText = "INSERT INTO [dbo].[AssetMaster] " &
                                        "           ([RFIDEPC] " &
                                        ",[RFIDTID] " &
                                        ",[TagFilterValue] " &
                                        ",[TagType] " &
                                        ",[AssetID] " &
                                        ",[CreateDate] " &
                                        ",[LastSeenStation] " &
                                        ",[LastSeen] " &
                                        "           ,[Location] " &
                                        ",[Description] " &
                                        ",[Notes] " &
                                        ",[Status] " &
                                        ",[HN] " &
                                        ",[LoadDate] " &
                                        "           ,[LoadNumber] " &
                                        ",[LoadStatus] " &
                                        ",[CompleteDate] " &
                                        ",[TimeStamp] " &
                                        ",[Field1Name] " &
                                        ",[Field1Value] " &
                                        ",[Field2Name] " &
                                        ",[Field2Value]) " &
                                        "     VALUES " &
                                        "           (@RFIDEPC " &
                                        ",@RFIDTID " &
                                        ",@TagFilterValue " &
                                        ",@TagType " &
                                        ",@AssetID " &
                                        ",@CreateDate " &
                                        ",@LastSeenStation " &
                                        ",@LastSeen " &
                                        "           ,@Location " &
                                        ",@Description " &
                                        ",@Notes " &
                                        ",@Status " &
                                        ",@HN " &
                                        ",@LoadDate " &
                                        "           ,@LoadNumber " &
                                        ",@LoadStatus " &
                                        ",@CompleteDate " &
                                        ",@TimeStamp " &
                                        ",@Field1Name " &
                                        ",@Field1Value " &
                                        ",@Field2Name " &
                                        ",@Field2Value )"

            Dim lngRowsAffected As Integer = 0

            ' As in the observation insert, the connection is opened only if needed and is left
            ' open for the owner of the command.
            If SqlCmd.Connection.State <> ConnectionState.Open Then SqlCmd.Connection.Open()
            lngRowsAffected = SqlCmd.ExecuteNonQuery()

            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Insert:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Insert:  Result of ExecuteNonQuery  result:{0}", lngRowsAffected.ToString())

            ' A True result needs at least one affected row; ErrMsg is untouched unless an
            ' exception was caught.
            If (lngRowsAffected > 0) Then
                _Asset_Insert = True
            End If

            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Insert:  Finished Insert Of Asset  result:{0}", _Asset_Insert.ToString())

        Catch expException As Exception
            _Asset_Insert = False
            ErrMsg = expException.Message
            ' The error log puts AssetId in the message's Obs slot, so the entry identifies the
            ' asset by its ID.
            AppLogger.LogMsg(LogLevel.Error, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Insert: Obs: {0} - Ex: {1}", TheAsset.AssetId, expException.Message)

        End Try

    End Function

    ''' <summary>
    ''' Rewrites every listed column of the AssetMaster rows whose AssetID equals TheAsset.AssetId.
    ''' AssetID appears only in the WHERE clause, so this method never changes an asset's ID.
    ''' </summary>
    Private Shared Function _Asset_Update(ByVal SqlCmd As SqlClient.SqlCommand, ByVal TheAsset As Asset, ByRef ErrMsg As String
    ) As Boolean

        _Asset_Update = False
        Dim datResetDate = New DateTime(1901, 1, 1)
        Try

            AppLogger.LogMsg(LogLevel.Trace, "QuataRen.Core.RenroVoCoreService._Asset_Update:  Start")

            SqlCmd.Parameters.Clear()

            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@AssetID", TheAsset.AssetId, 50, False))
            ' The raw TagType is logged before conversion, so it can be compared with the text
            ' bound on the next line.
            AppLogger.LogMsg(LogLevel.Trace, "The Tag Type Is: {0}", TheAsset.TagType)
            ' TagType is bound as the text from Asset.TagTypeToString.
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TagType", Asset.TagTypeToString(TheAsset.TagType), 10, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TagFilterValue", TheAsset.TagFilterValue))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@RFIDEPC", TheAsset.RFIDEPC, 60, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@RFIDTID", TheAsset.RFIDTID, 60, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@CreateDate", TheAsset.CreateDate, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LastSeenStation", TheAsset.LastSeenStation, 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LastSeen", TheAsset.LastSeen, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Location", TheAsset.Location, 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Description", TheAsset.Description, 1000, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Notes", TheAsset.Notes, 1000, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Status", TheAsset.Status, 20, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@HN", TheAsset.HN, 11, True))
            If TheAsset.LoadDate < datResetDate Then TheAsset.LoadDate = datResetDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LoadDate", TheAsset.LoadDate, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LoadNumber", TheAsset.LoadNumber, 20, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@LoadStatus", TheAsset.LoadStatus, 20, True))
            ' Only LoadDate and CompleteDate are raised to the 1901 cutoff before they are
            ' bound. CreateDate, LastSeen and TimeStamp are bound as they stand, with no
            ' cutoff applied.
            If TheAsset.CompleteDate < datResetDate Then TheAsset.CompleteDate = datResetDate
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@CompleteDate", TheAsset.CompleteDate, False))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@TimeStamp", TheAsset.TimeStamp, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field1Name", TheAsset.Field1Name, 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field1Value", TheAsset.Field1Value, 100, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field2Name", TheAsset.Field2Name, 50, True))
            SqlCmd.Parameters.Add(SqlConnectionManager.AsSqlParameter("@Field2Value", TheAsset.Field2Value, 100, True))
            ' Every column in the SET list is overwritten from TheAsset, so a field the caller
            ' left blank replaces the stored value instead of keeping it. To change only some
            ' fields, start from the asset's current values.
            SqlCmd.CommandText = "UPDATE [dbo].[AssetMaster] SET [RFIDEPC] = @RFIDEPC " &
             ",[RFIDTID] = @RFIDTID " &
             ",[TagFilterValue] = @TagFilterValue " &
             ",[TagType] = @TagType    " &
             ",[CreateDate] = @CreateDate " &
             ",[LastSeenStation] = @LastSeenStation " &
             ",[LastSeen] = @LastSeen    " &
             ",[Location] = @Location " &
             ",[Description] = @Description " &
             ",[Notes] = @Notes " &
             ",[Status] = @Status " &
             ",[HN] = @HN    " &
             ",[LoadDate] = @LoadDate " &
             ",[LoadNumber] = @LoadNumber " &
             ",[LoadStatus] = @LoadStatus   " &
             ",[CompleteDate] = @CompleteDate " &
             ",[TimeStamp] = @TimeStamp " &
             ",[Field1Name] = @Field1Name " &
             ",[Field1Value] = @Field1Value " &
             ",[Field2Name] = @Field2Name  " &
             ",[Field2Value] = @Field2Value  " &
             "WHERE [AssetID] = @AssetId "
            Dim lngRowsAffected As Integer = 0

            ' The connection is opened only if needed and stays open after the update.
            If SqlCmd.Connection.State <> ConnectionState.Open Then SqlCmd.Connection.Open()
            lngRowsAffected = SqlCmd.ExecuteNonQuery()

            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Update:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Update:  Result of ExecuteNonQuery  result:{0}", lngRowsAffected.ToString())

            ' An AssetID with no matching row affects zero rows and returns False without an
            ' exception, leaving ErrMsg as the caller passed it; that tells a missing asset apart
            ' from a database error. If several rows share the AssetID, all of them are updated
            ' and the result is True.
            If (lngRowsAffected > 0) Then
                _Asset_Update = True
            End If

            AppLogger.LogMsgUncond(LogLevel.Trace, " RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Update:  Finished Update of Asset  result:{0}", _Asset_Update.ToString())

        Catch expException As Exception
            _Asset_Update = False
            ErrMsg = expException.Message
            ' The message is logged at Error level and returned through ErrMsg, and the result is
            ' False whatever the update had reached.
            AppLogger.LogMsg(LogLevel.Error, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Update: Obs: {0} - Ex: {1}", TheAsset.AssetId, expException.Message)

        End Try
    End Function


#End Region


End Class
