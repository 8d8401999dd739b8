' Reads and writes station and antenna configuration rows in SQL Server, turning each row into a
' StationMaster or AntennaMaster object and back. Every method opens its own connection from
' GetRenroVoSqlConnectionString through OpenConnection, runs one parameterised command, then
' closes and disposes the connection before returning, so no connection or transaction is shared
' between calls. Exceptions do not reach the caller: they are caught, logged at Critical level and
' turned into a False or Nothing result. Stations are keyed by Name, and antennas by StationName
' together with AntennaID.
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports RenleTro.QuataRen.Core
Imports RenleTro.Data
Imports RenleTro.Logger
Imports RenleTro.Utilities

Partial Public Class RenroVoCoreService
    Implements ICoreService

#Region "StationMaster"

    ''' <summary>
    ''' Loads every StationMaster row, with no filter or ordering, into StnList. Returns True only
    ''' when the whole read finished; False means the connection could not be opened or the query or
    ''' a conversion threw.
    ''' </summary>
    Friend Shared Function GetStationMasterList(ByRef StnList As List(Of StationMaster)) As Boolean
        Dim bRes As Boolean = False
        ' The list is replaced before the connection is tried, so the caller always gets a
        ' non-Nothing list. After a failure it is empty or holds the rows read before the
        ' exception, while the result is False.
        StnList = New List(Of StationMaster)
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            ' When the connection cannot be opened, the Try block is skipped entirely, bRes stays
            ' False and only the debug count below is logged.
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Using sqlComm As New SqlCommand("SELECT [Name], [StationType], [Description], [CreationDate], [ActivationKey], [IPAddress], [AuthToken], [AuthTimestamp], [LicenseKey] FROM StationMaster", sqlConn)
                        Using sqlRead As SqlDataReader = sqlComm.ExecuteReader()
                            Do While sqlRead.Read()
                                Dim iStnMstr As New StationMaster
                                ' Each column is converted through a SqlConnectionManager helper
                                ' instead of being cast directly from the reader's Object value.
                                iStnMstr.Name = SqlConnectionManager.GetStringValue(sqlRead("Name"), Nothing, False)
                                iStnMstr.StationType = SqlConnectionManager.GetStringValue(sqlRead("StationType"), Nothing, False)
                                iStnMstr.Description = SqlConnectionManager.GetStringValue(sqlRead("Description"), Nothing, False)
                                iStnMstr.CreationDate = SqlConnectionManager.GetDateValue(sqlRead("CreationDate"), Nothing)
                                iStnMstr.ActivationKey = SqlConnectionManager.GetStringValue(sqlRead("ActivationKey"), Nothing, False)
                                iStnMstr.IPAddress = SqlConnectionManager.GetStringValue(sqlRead("IPAddress"), Nothing, False)
                                ' AuthToken is the only column read with True as the third
                                ' argument; the other string columns pass False.
                                iStnMstr.AuthToken = SqlConnectionManager.GetStringValue(sqlRead("AuthToken"), Nothing, True)
                                iStnMstr.AuthTimestamp = SqlConnectionManager.GetDateValue(sqlRead("AuthTimestamp"), Nothing)
                                iStnMstr.LicenseKey = SqlConnectionManager.GetStringValue(sqlRead("LicenseKey"), Nothing, False)
                                StnList.Add(iStnMstr)
                            Loop
                            ' Set only after the reader is exhausted, so an exception part way
                            ' through the rows leaves the result False.
                            bRes = True
                        End Using
                    End Using
                Catch ex As Exception
                    bRes = False
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.GetStationMasterList - Exception: {0}", ex.Message)
                End Try
            End If
            ' Runs whether or not the query succeeded, so a count of 0 in the log can mean either
            ' an empty table or a failed open or query.
            LogMsg(LogLevel.Debug, "RenroVoCoreService.GetStationMasterList:  Rec Cnt: {0}", StnList.Count.ToString)
            ' Close is explicit, and the End Using that follows disposes the connection on every
            ' path, including Return statements taken inside it.
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using

        Return bRes
    End Function

    ''' <summary>
    ''' Overwrites StationType, Description, ActivationKey and LicenseKey of the station whose Name
    ''' matches. Returns True only when exactly one row changed. CreationDate, IPAddress, AuthToken
    ''' and AuthTimestamp keep their stored values.
    ''' </summary>
    Friend Shared Function UpdateStation(ByVal StnMaster As StationMaster) As Boolean
        Dim bRes As Boolean = False

        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Using objCommand As SqlCommand = sqlConn.CreateCommand

                        ' Name appears only in the WHERE clause, so this method cannot rename a
                        ' station; a different name targets a different row or none.
                        objCommand.CommandText = "UPDATE [dbo].[StationMaster]    " & _
                            "SET [StationType] = @StationType " & _
                            ",[Description] = @Description " & _
                            ",[ActivationKey] = @ActivationKey " & _
                            ",[LicenseKey] = @LicenseKey " & _
                            " WHERE  [Name] = @Name "

                        ' A property that is Nothing is sent as DBNull and written as NULL; a
                        ' parameter with no value would be taken by SQL Server as not supplied.
                        objCommand.Parameters.AddWithValue("@StationType", StnMaster.StationType)
                        ' Only the three optional columns get the DBNull substitution; StationType
                        ' and Name are passed as the object holds them.
                        objCommand.Parameters.AddWithValue("@Description", If(CObj(StnMaster.Description), DBNull.Value))
                        objCommand.Parameters.AddWithValue("@ActivationKey", If(CObj(StnMaster.ActivationKey), DBNull.Value))
                        objCommand.Parameters.AddWithValue("@LicenseKey", If(CObj(StnMaster.LicenseKey), DBNull.Value))

                        objCommand.Parameters.AddWithValue("@Name", StnMaster.Name)
                        ' A Name that matches no row gives 0 and so False, with nothing logged,
                        ' the same result as a failed connection. A count above 1 would also give
                        ' False even though those rows were changed.
                        bRes = objCommand.ExecuteNonQuery = 1
                    End Using
                Catch ex As Exception
                    bRes = False
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.UpdateStation - Exception: {0}", ex.Message)
                End Try

            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using
        Return bRes
    End Function

    ''' <summary>
    ''' Adds one station row and returns True when the insert affected exactly one row. Any SQL
    ''' error is caught, logged and returned as False.
    ''' </summary>
    Friend Shared Function InsertStation(ByVal StnMaster As StationMaster) As Boolean
        Dim bRes As Boolean = False
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    ' IPAddress, AuthToken and AuthTimestamp are not in the column list, so a new
                    ' station starts with whatever the table supplies for those columns. None of
                    ' these three is written anywhere in this file.
                    Using sqlComm As New SqlCommand("INSERT INTO [StationMaster] " & _
                                        "([Name] " & _
                                        ",[StationType] " & _
                                        ",[Description] " & _
                                        ",[CreationDate] " & _
                                        ",[ActivationKey] " & _
                                        ",[LicenseKey] " & _
                                        ") VALUES " & _
                                        "(@Name " & _
                                        ",@StationType " & _
                                        ",@Description " & _
                                        ",@CreationDate " & _
                                        ",@ActivationKey " & _
                                        ",@LicenseKey) ", sqlConn)
                        sqlComm.Parameters.AddWithValue("@Name", StnMaster.Name)
                        sqlComm.Parameters.AddWithValue("@StationType", StnMaster.StationType)
                        sqlComm.Parameters.AddWithValue("@Description", If(CObj(StnMaster.Description), DBNull.Value))
                        ' CreationDate is stamped with the server's local clock at insert time;
                        ' any CreationDate already on StnMaster is ignored.
                        sqlComm.Parameters.AddWithValue("@CreationDate", Date.Now)
                        sqlComm.Parameters.AddWithValue("@ActivationKey", If(CObj(StnMaster.ActivationKey), DBNull.Value))
                        sqlComm.Parameters.AddWithValue("@LicenseKey", If(CObj(StnMaster.LicenseKey), DBNull.Value))
                        ' Returning from inside the Using blocks still disposes the command and
                        ' connection, so the Close below only runs on the failure paths.
                        Return (sqlComm.ExecuteNonQuery = 1)
                    End Using

                Catch ex As Exception
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.InsertStation - Exception: {0}", ex.Message)
                End Try

            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using
        ' Reached only when the connection could not be opened or the insert threw.
        Return False
    End Function

    ''' <summary>
    ''' Deletes the station with the given Name and returns True only when exactly one row was
    ''' removed, so an unknown name returns False just like a failure. Antenna rows for that station
    ''' are not touched here.
    ''' </summary>
    Friend Shared Function DeleteStation(ByVal Name As String) As Boolean
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Using sqlComm As SqlCommand = New SqlCommand("DELETE FROM [StationMaster] WHERE [Name] = @Name", sqlConn)
                        ' Builds the SqlParameter directly; the constructor infers the parameter
                        ' type from the value, as AddWithValue does in the other methods.
                        sqlComm.Parameters.Add(New SqlParameter("@Name", Name))
                        Return (sqlComm.ExecuteNonQuery = 1)
                    End Using

                Catch ex As Exception
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.DeleteStation - Exception: {0}", ex.Message)
                End Try

            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using
        Return False
    End Function

#End Region

#Region "AntennaMaster"

    ''' <summary>
    ''' Reads the antennas of one station ordered by PortalName and then AntennaID, which keeps
    ''' antennas of the same portal together. The list is handed to lstAnts only after every row was
    ''' read.
    ''' </summary>
    Friend Shared Function GetAntennasByStation(ByVal StationName As String,
                                                ByRef lstAnts As List(Of AntennaMaster)) As Boolean
        Dim bRes As Boolean = False
        ' Rows are collected in a local list, so on any failure lstAnts keeps whatever the caller
        ' passed in, which may be Nothing. GetAntennaMasterList differs: it always replaces its
        ' list argument.
        Dim retlst As New List(Of AntennaMaster)
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Dim szAntennas As String = String.Empty
                    Using sqlComm As New SqlCommand("SELECT [_id] ,[StationName] ,[PortalName] " & _
                                                    ",[AntennaID] ,[RFIDAntenna] ,[TxPower] ,[RxSensitivity] " & _
                                                    ",[Enabled] ,[TimeStamp] " & _
                                                    " FROM AntennaMaster WHERE [StationName] = @StationName " & _
                                                    " ORDER BY [PortalName], [AntennaID]", sqlConn)
                        sqlComm.Parameters.AddWithValue("@StationName", StationName)
                        ' Trim is called on StationName here, so a Nothing station name raises an
                        ' exception before the query runs, and the Catch turns it into False.
                        LogMsg(LogLevel.Debug, "RenroVoCoreService.GetAntennasByStation -Database Call - '{0}' ", StationName.Trim)

                        Using sqlRead As SqlDataReader = sqlComm.ExecuteReader()
                            Do While sqlRead.Read()
                                Dim iMstr As New AntennaMaster
                                With iMstr
                                    ._id = SqlConnectionManager.GetIntegerValue(sqlRead("_id"), 0)
                                    .StationName = SqlConnectionManager.GetStringValue(sqlRead("StationName"), Nothing, False)
                                    .PortalName = SqlConnectionManager.GetStringValue(sqlRead("PortalName"), Nothing, False)
                                    .AntennaID = SqlConnectionManager.GetIntegerValue(sqlRead("AntennaID"), 0)
                                    ' RFIDAntenna is read as text and converted with CInt. A
                                    ' stored value that is not numeric throws, and the Catch then
                                    ' fails the whole list rather than skipping that row.
                                    .RFIDAntenna = CInt(SqlConnectionManager.GetStringValue(sqlRead("RFIDAntenna"), Nothing, False))
                                    .TxPower = SqlConnectionManager.GetDoubleValue(sqlRead("TxPower"), 0)
                                    .RxSensitivity = SqlConnectionManager.GetIntegerValue(sqlRead("RxSensitivity"), 0)
                                    .Enabled = SqlConnectionManager.GetBooleanValue(sqlRead("Enabled"), False)
                                    ' The reader is asked for "Timestamp" while the SELECT lists
                                    ' [TimeStamp]. SqlDataReader's name lookup falls back to a
                                    ' case-insensitive match, so both resolve to the same column.
                                    .TimeStamp = SqlConnectionManager.GetDateValue(sqlRead("Timestamp"), Nothing)

                                    LogMsg(LogLevel.Debug, "RenroVoCoreService.GetAntennasByStation - Read Rows - Antenna='{0}' Antennas={1}",
                                        .AntennaID.ToString, szAntennas)
                                End With
                                retlst.Add(iMstr)
                            Loop
                            bRes = True
                        End Using
                    End Using
                    ' Reached only after the reader finished without an exception, so the caller
                    ' never receives a partly filled list from this method.
                    lstAnts = retlst
                Catch ex As Exception
                    bRes = False
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.GetAntennaMasterList - Exception: {0}", ex.Message)
                End Try
            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using
        ' Logs the local list's count, which is 0 after a failure even though lstAnts was left
        ' unchanged.
        LogMsg(LogLevel.Debug, "RenroVoCoreService.GetAntennasByStation -Return Antennas count - '{0}' ", retlst.Count.ToString)

        Return bRes
    End Function


    ''' <summary>
    ''' Get an Antenna definition from Database
    ''' </summary>
    Friend Shared Function _AntennaMaster_GetByAnt(ByVal Station As String, ByVal AntId As Integer) As AntennaMaster
        ' retMaster starts as Nothing, so a failed OpenConnection, which skips the Try entirely,
        ' also returns Nothing to the caller.
        Dim retMaster As AntennaMaster = Nothing
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    ' Only the first row is read. If several rows share this station and antenna
                    ' ID, the ORDER BY makes the one with the lowest PortalName win.
                    Using sqlComm As New SqlCommand("SELECT [_id], [StationName], [PortalName], [AntennaID], [RFIDAntenna], [TxPower], " &
                                                         "[RxSensitivity], [Enabled], [TimeStamp] " &
                                                    "FROM [AntennaMaster] " &
                                                    "WHERE [StationName] = @StationName AND [AntennaID] = @AntennaID " &
                                                    " ORDER BY [PortalName], [AntennaID] ", sqlConn)

                        sqlComm.Parameters.AddWithValue("@StationName", Station)
                        sqlComm.Parameters.AddWithValue("@AntennaID", AntId)

                        Using sqlRead As SqlDataReader = sqlComm.ExecuteReader()
                            ' No matching row answers NotFound; Nothing means a failed query.
                            If Not sqlRead.Read() Then Return New AntennaMaster(ErrorCode.NotFound, "Antenna Not Found")
                            Dim iMstr As New AntennaMaster
                            With iMstr
                                ._id = SqlConnectionManager.GetIntegerValue(sqlRead("_id"), 0)
                                .StationName = SqlConnectionManager.GetStringValue(sqlRead("StationName"), Nothing, False)
                                .PortalName = SqlConnectionManager.GetStringValue(sqlRead("PortalName"), Nothing, False)
                                .AntennaID = SqlConnectionManager.GetIntegerValue(sqlRead("AntennaID"), 0)
                                ' As in the list methods, non-numeric RFIDAntenna text makes CInt
                                ' throw, and the Catch turns the lookup into Nothing rather than
                                ' NotFound.
                                .RFIDAntenna = CInt(SqlConnectionManager.GetStringValue(sqlRead("RFIDAntenna"), Nothing, False))
                                .TxPower = SqlConnectionManager.GetDoubleValue(sqlRead("TxPower"), 0)
                                .RxSensitivity = SqlConnectionManager.GetIntegerValue(sqlRead("RxSensitivity"), 0)
                                .Enabled = SqlConnectionManager.GetBooleanValue(sqlRead("Enabled"), False)
                                .TimeStamp = SqlConnectionManager.GetDateValue(sqlRead("Timestamp"), Nothing)
                                LogMsg(LogLevel.Debug, "RenroVoCoreService.GetAntennasByStation - Read Rows - Antenna='{0}' ",
                                    .AntennaID.ToString)
                            End With

                            ' Assigned only after every field converted, so an exception inside
                            ' the With block leaves retMaster as Nothing rather than half filled.
                            retMaster = iMstr
                        End Using
                    End Using
                Catch ex As Exception
                    retMaster = Nothing
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.GetAntennaMasterList - Exception: {0}", ex.Message)
                End Try
            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using
        Return retMaster
    End Function

    ''' <summary>
    ''' Loads all antennas of a station into AntList ordered by AntennaID only, so antennas of
    ''' different portals interleave. AntList is replaced with a new list before the connection is
    ''' tried, so it is never Nothing afterwards.
    ''' </summary>
    Friend Shared Function GetAntennaMasterList(ByVal StationName As String, ByRef AntList As List(Of AntennaMaster)) As Boolean
        Dim bRes As Boolean = False
        AntList = New List(Of AntennaMaster)
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Using sqlComm As New SqlCommand("SELECT [_id], [StationName], [PortalName], [AntennaID], [RFIDAntenna], [TxPower], [RxSensitivity], [Enabled], [TimeStamp] FROM [AntennaMaster] " &
                                                        "WHERE [StationName] = @StationName " &
                                                        " ORDER BY AntennaID", sqlConn)
                        sqlComm.Parameters.AddWithValue("@StationName", StationName)
                        Using sqlRead As SqlDataReader = sqlComm.ExecuteReader()
                            Do While sqlRead.Read()
                                Dim iMstr As New AntennaMaster
                                iMstr._id = SqlConnectionManager.GetIntegerValue(sqlRead("_id"), 0)
                                iMstr.StationName = SqlConnectionManager.GetStringValue(sqlRead("StationName"), Nothing, False)
                                iMstr.PortalName = SqlConnectionManager.GetStringValue(sqlRead("PortalName"), Nothing, False)
                                iMstr.AntennaID = SqlConnectionManager.GetIntegerValue(sqlRead("AntennaID"), 0)
                                ' Non-numeric RFIDAntenna text throws here and fails the whole
                                ' call.
                                iMstr.RFIDAntenna = CInt(SqlConnectionManager.GetStringValue(sqlRead("RFIDAntenna"), Nothing, False))
                                iMstr.TxPower = SqlConnectionManager.GetDoubleValue(sqlRead("TxPower"), 0)
                                iMstr.RxSensitivity = SqlConnectionManager.GetIntegerValue(sqlRead("RxSensitivity"), 0)
                                iMstr.Enabled = SqlConnectionManager.GetBooleanValue(sqlRead("Enabled"), False)
                                iMstr.TimeStamp = SqlConnectionManager.GetDateValue(sqlRead("Timestamp"), Nothing)
                                AntList.Add(iMstr)
                            Loop
                            ' True also for a station with no antennas; an empty list is not
                            ' treated as a failure.
                            bRes = True
                        End Using
                    End Using
                Catch ex As Exception
                    bRes = False
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.GetAntennaMasterList - Exception: {0}", ex.Message)
                End Try
            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using
        Return bRes
    End Function

    ''' <summary>
    ''' Works like the station-only overload but adds a PortalName filter; a row is returned only
    ''' when both names match.
    ''' </summary>
    Friend Shared Function GetAntennaMasterList(ByVal StationName As String, ByVal PortalName As String, ByRef AntList As List(Of AntennaMaster)) As Boolean
        Dim bRes As Boolean = False
        AntList = New List(Of AntennaMaster)
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Using sqlComm As New SqlCommand("SELECT [_id], [StationName], [PortalName], [AntennaID], [RFIDAntenna], [TxPower], [RxSensitivity], [Enabled], [TimeStamp] FROM [AntennaMaster] " &
                                                        "WHERE [StationName] = @StationName AND [PortalName] = @PortalName " &
                                                        " ORDER BY AntennaID", sqlConn)
                        sqlComm.Parameters.AddWithValue("@StationName", StationName)
                        sqlComm.Parameters.AddWithValue("@PortalName", PortalName)

                        Using sqlRead As SqlDataReader = sqlComm.ExecuteReader()
                            Do While sqlRead.Read()
                                Dim iMstr As New AntennaMaster
                                iMstr._id = SqlConnectionManager.GetIntegerValue(sqlRead("_id"), 0)
                                iMstr.StationName = SqlConnectionManager.GetStringValue(sqlRead("StationName"), Nothing, False)
                                iMstr.PortalName = SqlConnectionManager.GetStringValue(sqlRead("PortalName"), Nothing, False)
                                iMstr.AntennaID = SqlConnectionManager.GetIntegerValue(sqlRead("AntennaID"), 0)
                                iMstr.RFIDAntenna = CInt(SqlConnectionManager.GetStringValue(sqlRead("RFIDAntenna"), Nothing, False))
                                iMstr.TxPower = SqlConnectionManager.GetDoubleValue(sqlRead("TxPower"), 0)
                                iMstr.RxSensitivity = SqlConnectionManager.GetIntegerValue(sqlRead("RxSensitivity"), 0)
                                iMstr.Enabled = SqlConnectionManager.GetBooleanValue(sqlRead("Enabled"), False)
                                iMstr.TimeStamp = SqlConnectionManager.GetDateValue(sqlRead("Timestamp"), Nothing)
                                AntList.Add(iMstr)
                            Loop
                            ' As in the other overload, an empty result still returns True. On an
                            ' exception, AntList may hold the rows read before it while the result
                            ' is False.
                            bRes = True
                        End Using
                    End Using
                Catch ex As Exception
                    bRes = False
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.GetAntennaMasterList - Exception: {0}", ex.Message)
                End Try
            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using
        Return bRes
    End Function

    ''' <summary>
    ''' Updates the antenna identified by StationName and AntennaID. Both appear only in the WHERE
    ''' clause and cannot be changed here. PortalName is written, so this can move an antenna to
    ''' another portal of the same station.
    ''' </summary>
    Friend Shared Function UpdateAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean
        Dim bRes As Boolean = False

        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Using objCommand As SqlCommand = sqlConn.CreateCommand

                        objCommand.CommandText = "UPDATE [AntennaMaster] " &
                            "SET [PortalName] = @PortalName, [RFIDAntenna] = @RFIDAntenna, " &
                            "[TxPower] = @TxPower, [RxSensitivity] = @RxSensitivity, [Enabled] = @Enabled, [TimeStamp] = @TimeStamp " &
                            "WHERE [StationName] = @StationName AND [AntennaID] = @AntennaID"

                        objCommand.Parameters.AddWithValue("@PortalName", AntMaster.PortalName)
                        objCommand.Parameters.AddWithValue("@RFIDAntenna", AntMaster.RFIDAntenna)

                        objCommand.Parameters.AddWithValue("@TxPower", AntMaster.TxPower)
                        objCommand.Parameters.AddWithValue("@RxSensitivity", AntMaster.RxSensitivity)
                        ' Enabled is sent as a 16-bit integer rather than a Boolean: True becomes
                        ' 1 and False becomes 0.
                        Dim iEnabled As Int16 = 1 : If AntMaster.Enabled = False Then iEnabled = 0
                        objCommand.Parameters.AddWithValue("@Enabled", iEnabled)
                        ' TimeStamp always records the moment of this update; the value held in
                        ' AntMaster.TimeStamp is not written.
                        objCommand.Parameters.AddWithValue("@TimeStamp", Microsoft.VisualBasic.Now)

                        objCommand.Parameters.AddWithValue("@StationName", AntMaster.StationName)
                        objCommand.Parameters.AddWithValue("@AntennaID", AntMaster.AntennaID)

                        ' Zero matched rows, for example an antenna ID that was never inserted,
                        ' return False without logging. Callers cannot tell this apart from a
                        ' database error by the result alone.
                        bRes = (objCommand.ExecuteNonQuery = 1)
                    End Using
                Catch ex As Exception
                    bRes = False
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.UpdateAntennaMaster - Exception: {0}", ex.Message)
                End Try
            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using

        Return bRes
    End Function

    ''' <summary>
    ''' Adds one antenna row. _id is not in the column list, so its value is left to the database,
    ''' and the new row's _id is not read back into AntMaster.
    ''' </summary>
    Friend Shared Function InsertAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean
        Using sqlConn As New SqlConnection(GetRenroVoSqlConnectionString)
            Dim szErrMsg As String = ""
            If OpenConnection(sqlConn, szErrMsg) Then
                Try
                    Using sqlComm As New SqlCommand("INSERT INTO [AntennaMaster] " & _
                                        "( [StationName], [PortalName], [AntennaID], [RFIDAntenna], [TxPower], [RxSensitivity], [Enabled], [TimeStamp] ) " &
                                       "VALUES " &
                                       "( @StationName, @PortalName, @AntennaID, @RFIDAntenna, @TxPower, @RxSensitivity, @Enabled, @TimeStamp )", sqlConn)

                        sqlComm.Parameters.AddWithValue("@StationName", AntMaster.StationName)
                        sqlComm.Parameters.AddWithValue("@PortalName", AntMaster.PortalName)
                        sqlComm.Parameters.AddWithValue("@AntennaID", AntMaster.AntennaID)
                        sqlComm.Parameters.AddWithValue("@RFIDAntenna", AntMaster.RFIDAntenna)
                        sqlComm.Parameters.AddWithValue("@TxPower", AntMaster.TxPower)
                        sqlComm.Parameters.AddWithValue("@RxSensitivity", AntMaster.RxSensitivity)
                        ' Same 1 or 0 conversion of Enabled as in UpdateAntennaMaster.
                        Dim iEnabled As Int16 = 1 : If AntMaster.Enabled = False Then iEnabled = 0
                        sqlComm.Parameters.AddWithValue("@Enabled", iEnabled)
                        ' TimeStamp records the insert time; any value in AntMaster.TimeStamp is
                        ' ignored.
                        sqlComm.Parameters.AddWithValue("@TimeStamp", Date.Now)

                        ' Exactly one affected row means success. The Return inside the Using
                        ' blocks still disposes the command and connection.
                        Return (sqlComm.ExecuteNonQuery = 1)
                    End Using

                Catch ex As Exception
                    LogMsg(LogLevel.Critical, "RenroVoCoreService.InsertAntennaMaster - Exception: {0}", ex.Message)
                End Try
            End If
            If sqlConn.State = ConnectionState.Open Then sqlConn.Close()
        End Using

        ' Reached after a failed open or a caught exception, and both are reported as False.
        Return False
    End Function


#End Region

End Class
