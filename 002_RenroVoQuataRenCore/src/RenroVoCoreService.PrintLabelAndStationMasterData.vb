' Reads and writes label-print rows and station rows in SQL Server through ADO.NET, as shared
' helpers of the partial class RenroVoCoreService. The two label queries fill a list of LabelPrint
' from the RFIDLabelPrint table, filtered either by the reprint flag or by asset id, and report
' success through a Boolean while handing the list back ByRef. The station lookups by activation
' key or auth token always return a StationMaster whose error code tells the caller what happened,
' rather than throwing. The auth-token writers update token, timestamp and IP address in
' StationMaster. Some methods open a closed connection themselves, some assume it is already open,
' and ClearAuthToken(StnMaster) and ClearAllAuthTokens create and close their own.
#Region "Imports"

Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.IO.Ports
Imports RenleTro
Imports RenleTro.Data
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports RenroVo.QuataRen.TagStructure
Imports Westwind.Utilities
#End Region

Partial Public Class RenroVoCoreService
    Implements RenleTro.QuataRen.Core.ICoreService

#Region "Private (and Friend) Shared Methods   Database Access"


#Region "***** PrintLabel"

    ''' <summary>
    ''' Returns True only when the reader loop runs to its end. On any failure, _PrintLabelLst keeps
    ''' whatever the caller passed in, so check the result before using the list. ErrMsg is not
    ''' assigned here, and failures reach only the Debug log.
    ''' </summary>
    Private Shared Function _PrintLabel_GetByReprintLabel(ByVal SqlConn As SqlConnection, _ReprintLabel As Boolean, ByRef _PrintLabelLst As List(Of LabelPrint), ByRef ErrMsg As String) As Boolean
        Dim RetVal As Boolean = False
        Dim _PrintLabelItem As LabelPrint = Nothing
        Dim _PrintLabelList As List(Of LabelPrint) = Nothing
        ' This date is the fallback for NULL OrigPrintDate and TimeStamp columns. A stored
        ' 1901-01-01 therefore looks the same to callers as a missing date.
        Dim _nullDate As New DateTime(1901, 1, 1)
        Using SqlCmd As New SqlCommand("SELECT [RecordId] ,[AssetId] ,[AssetType] ,[LabelField1Val] ,[LabelField2Val] ,[LabelField3Val]       ,[LabelField4Val] ,[LabelField5Val] ,[LabelField6Val] ,[PrinterIPAddress] ,[PrintLabel]       ,[ReprintLabel] ,[QtyToPrint] ,[OrigPrintDate] ,[TimeStamp]   FROM [dbo].[RFIDLabelPrint]  WHERE [ReprintLabel] = @ReprintLabel ", SqlConn)

            ' The result of OpenConnection is not checked here. The state is read again below, so
            ' a failed open skips the query and the method returns False.
            If SqlConn.State <> ConnectionState.Open Then
                OpenConnection(SqlConn, "")
            End If
            If SqlConn.State = ConnectionState.Open Then
                Try
                    SqlCmd.CommandText = "SELECT [RecordId] ,[AssetId] ,[AssetType] ,[LabelField1Val] ,[LabelField2Val] ,[LabelField3Val]       ,[LabelField4Val] ,[LabelField5Val] ,[LabelField6Val] ,[PrinterIPAddress] ,[PrintLabel]       ,[ReprintLabel] ,[QtyToPrint] ,[OrigPrintDate] ,[TimeStamp]   FROM [dbo].[RFIDLabelPrint]  WHERE [ReprintLabel] = @ReprintLabel "
                    ' AddWithValue takes the parameter type from the Boolean, so the filter
                    ' compares against True or False only.
                    SqlCmd.Parameters.AddWithValue("@ReprintLabel", _ReprintLabel)
                    ' The list is created before the query runs. A query that matches no rows
                    ' therefore still returns True with an empty list.
                    _PrintLabelList = New List(Of LabelPrint)
                    Using SqlRdr As SqlDataReader = SqlCmd.ExecuteReader
                        Try
                            While SqlRdr.Read
                                _PrintLabelItem = New LabelPrint
                                ' Null defaults are RecordId 0, AssetType 1 and QtyToPrint 1;
                                ' strings fall back to empty and flags to False. For example, a
                                ' row whose QtyToPrint is NULL comes back asking for one copy.
                                _PrintLabelItem.RecordId = SqlConnectionManager.GetIntegerValue(SqlRdr("RecordId"), 0)
                                _PrintLabelItem.AssetType = SqlConnectionManager.GetIntegerValue(SqlRdr("AssetType"), 1)
                                _PrintLabelItem.AssetId = SqlConnectionManager.GetStringValue(SqlRdr("AssetId"), String.Empty, True)
                                _PrintLabelItem.LabelField1Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField1Val"), String.Empty, True)
                                _PrintLabelItem.LabelField2Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField2Val"), String.Empty, True)
                                _PrintLabelItem.LabelField3Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField3Val"), String.Empty, True)
                                _PrintLabelItem.LabelField4Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField4Val"), String.Empty, True)
                                _PrintLabelItem.LabelField5Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField5Val"), String.Empty, True)
                                _PrintLabelItem.LabelField6Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField6Val"), String.Empty, True)
                                _PrintLabelItem.PrinterIPAddress = SqlConnectionManager.GetStringValue(SqlRdr("PrinterIPAddress"), String.Empty, True)
                                _PrintLabelItem.PrintLabel = SqlConnectionManager.GetBooleanValue(SqlRdr("PrintLabel"), False)
                                _PrintLabelItem.ReprintLabel = SqlConnectionManager.GetBooleanValue(SqlRdr("ReprintLabel"), False)
                                _PrintLabelItem.QtyToPrint = SqlConnectionManager.GetIntegerValue(SqlRdr("QtyToPrint"), 1)
                                _PrintLabelItem.OrigPrintDate = SqlConnectionManager.GetDateValue(SqlRdr("OrigPrintDate"), _nullDate)
                                _PrintLabelItem.TimeStamp = SqlConnectionManager.GetDateValue(SqlRdr("TimeStamp"), _nullDate)
                                _PrintLabelList.Add(_PrintLabelItem)
                            End While
                            ' The list is handed out only after every row has been read. An
                            ' exception part-way through discards the rows already built and
                            ' leaves the ByRef argument untouched.
                            _PrintLabelLst = _PrintLabelList
                            RetVal = True
                        Catch ex As Exception
                            ' This inner handler catches errors while reading rows. The outer
                            ' handler below catches errors raised by ExecuteReader itself, such as
                            ' a failing statement.
                            AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._PrintLabel_GetByReprintLabel.UsingSqlRdr Error = {0}", ex.Message + vbNewLine + ex.ToString)
                        End Try
                    End Using
                Catch ex As Exception
                    AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._PrintLabel_GetByReprintLabel.UsingSqlCmd Error = {0}",
                                     ex.Message + vbNewLine + ex.ToString)
                End Try
            End If
        End Using
        Return RetVal
    End Function
    ''' <summary>
    ''' Works like the reprint query but filters on AssetId. Every row for that asset is returned,
    ''' so one asset can yield several LabelPrint entries. An asset with no rows gives True and an
    ''' empty list.
    ''' </summary>
    Private Shared Function _PrintLabel_GetByAssetId(ByVal SqlConn As SqlConnection, _AssetId As String, ByRef _PrintLabelLst As List(Of LabelPrint), ByRef ErrMsg As String) As Boolean
        Dim RetVal As Boolean = False
        Dim _PrintLabelItem As LabelPrint = Nothing
        Dim _PrintLabelList As List(Of LabelPrint) = Nothing
        Dim _nullDate As New DateTime(1901, 1, 1)
        Using SqlCmd As New SqlCommand("SELECT [RecordId] ,[AssetId] ,[AssetType] ,[LabelField1Val] ,[LabelField2Val] ,[LabelField3Val]       ,[LabelField4Val] ,[LabelField5Val] ,[LabelField6Val] ,[PrinterIPAddress] ,[PrintLabel]       ,[ReprintLabel] ,[QtyToPrint] ,[OrigPrintDate] ,[TimeStamp]   FROM [dbo].[RFIDLabelPrint]  WHERE [AssetId] = @_AssetId ", SqlConn)

            ' As in the reprint query, the open is attempted but its result is not checked; the
            ' state test below decides whether the query runs.
            If SqlConn.State <> ConnectionState.Open Then
                OpenConnection(SqlConn, "")
            End If
            If SqlConn.State = ConnectionState.Open Then
                Try
                    SqlCmd.CommandText = "SELECT [RecordId] ,[AssetId] ,[AssetType] ,[LabelField1Val] ,[LabelField2Val] ,[LabelField3Val]       ,[LabelField4Val] ,[LabelField5Val] ,[LabelField6Val] ,[PrinterIPAddress] ,[PrintLabel]       ,[ReprintLabel] ,[QtyToPrint] ,[OrigPrintDate] ,[TimeStamp]   FROM [dbo].[RFIDLabelPrint]  WHERE [AssetId] = @_AssetId "
                    SqlCmd.Parameters.AddWithValue("@_AssetId", _AssetId)
                    _PrintLabelList = New List(Of LabelPrint)
                    Using SqlRdr As SqlDataReader = SqlCmd.ExecuteReader
                        Try
                            While SqlRdr.Read
                                _PrintLabelItem = New LabelPrint
                                _PrintLabelItem.RecordId = SqlConnectionManager.GetIntegerValue(SqlRdr("RecordId"), 0)
                                _PrintLabelItem.AssetType = SqlConnectionManager.GetIntegerValue(SqlRdr("AssetType"), 1)
                                _PrintLabelItem.AssetId = SqlConnectionManager.GetStringValue(SqlRdr("AssetId"), String.Empty, True)
                                _PrintLabelItem.LabelField1Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField1Val"), String.Empty, True)
                                _PrintLabelItem.LabelField2Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField2Val"), String.Empty, True)
                                _PrintLabelItem.LabelField3Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField3Val"), String.Empty, True)
                                _PrintLabelItem.LabelField4Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField4Val"), String.Empty, True)
                                _PrintLabelItem.LabelField5Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField5Val"), String.Empty, True)
                                _PrintLabelItem.LabelField6Val = SqlConnectionManager.GetStringValue(SqlRdr("LabelField6Val"), String.Empty, True)
                                _PrintLabelItem.PrinterIPAddress = SqlConnectionManager.GetStringValue(SqlRdr("PrinterIPAddress"), String.Empty, True)
                                _PrintLabelItem.PrintLabel = SqlConnectionManager.GetBooleanValue(SqlRdr("PrintLabel"), False)
                                _PrintLabelItem.ReprintLabel = SqlConnectionManager.GetBooleanValue(SqlRdr("ReprintLabel"), False)
                                _PrintLabelItem.QtyToPrint = SqlConnectionManager.GetIntegerValue(SqlRdr("QtyToPrint"), 1)
                                _PrintLabelItem.OrigPrintDate = SqlConnectionManager.GetDateValue(SqlRdr("OrigPrintDate"), _nullDate)
                                _PrintLabelItem.TimeStamp = SqlConnectionManager.GetDateValue(SqlRdr("TimeStamp"), _nullDate)
                                _PrintLabelList.Add(_PrintLabelItem)
                            End While
                            ' Assigned only after the loop completes. A read error keeps the
                            ' caller's original list and makes the method return False.
                            _PrintLabelLst = _PrintLabelList
                            RetVal = True
                        Catch ex As Exception
                            AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._PrintLabel_GetByAssetId.UsingSqlRdr Error = {0}", ex.Message + vbNewLine + ex.ToString)
                        End Try
                    End Using
                Catch ex As Exception
                    AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService._PrintLabel_GetByAssetId.UsingSqlCmd Error = {0}", ex.Message + vbNewLine + ex.ToString)
                End Try
            End If
        End Using
        Return RetVal
    End Function

#End Region ' ***** PrintLabel

    ''' <summary>
    ''' Does not open SqlConn, so the caller must pass an open connection; otherwise ExecuteReader
    ''' throws and the catch below reports it. The result starts in the UnknownError state and ends
    ''' in one of three states. A matching row clears the error. No row sets StationDoesNotExist. An
    ''' exception sets UnknownCoreWebMethodException with the exception message. Only the first row
    ''' read is used if several stations share the key.
    ''' </summary>
    Friend Shared Function GetStationMasterByActivationKey(ByVal SqlConn As SqlConnection, ByVal ActivationKey As String) As StationMaster
        Dim StnMaster As New StationMaster(ErrorCode.UnknownError, "Unknown Error")
        Try
            Using SqlCmd As SqlCommand = SqlConn.CreateCommand()
                SqlCmd.CommandText = "SELECT [Name], [StationType], [Description], [CreationDate], [ActivationKey], [IPAddress], [AuthToken], [AuthTimestamp], [LicenseKey]  FROM StationMaster WHERE [ActivationKey] = @ActivationKey"
                SqlCmd.Parameters.AddWithValue("@ActivationKey", ActivationKey)
                Using SqlRdr As SqlDataReader = SqlCmd.ExecuteReader()
                    If SqlRdr.Read Then
                        ' The error is cleared on the same object that was built with
                        ' UnknownError, before its fields are filled.
                        StnMaster.ClearError()
                        StnMaster.Name = SqlConnectionManager.GetStringValue(SqlRdr("Name"), Nothing, False)
                        StnMaster.StationType = SqlConnectionManager.GetStringValue(SqlRdr("StationType"), Nothing, False)
                        StnMaster.Description = SqlConnectionManager.GetStringValue(SqlRdr("Description"), Nothing, False)
                        StnMaster.CreationDate = SqlConnectionManager.GetDateValue(SqlRdr("CreationDate"), Nothing)
                        StnMaster.ActivationKey = SqlConnectionManager.GetStringValue(SqlRdr("ActivationKey"), Nothing, False)
                        StnMaster.IPAddress = SqlConnectionManager.GetStringValue(SqlRdr("IPAddress"), Nothing, False)
                        StnMaster.AuthToken = SqlConnectionManager.GetStringValue(SqlRdr("AuthToken"), Nothing, False)
                        StnMaster.AuthTimestamp = SqlConnectionManager.GetDateValue(SqlRdr("AuthTimestamp"), Nothing)
                        StnMaster.LicenseKey = SqlConnectionManager.GetStringValue(SqlRdr("LicenseKey"), Nothing, False)
                    Else
                        ' Reached when the key matches no row, including a key of Nothing or one
                        ' that has been changed since.
                        StnMaster.SetError(ErrorCode.StationDoesNotExist, "Station Does not Exist on Core")
                    End If
                End Using
            End Using
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception Caught in RenroVoCoreService.GetStationMasterByActivationKey: {0}", ex)
            StnMaster.SetError(ErrorCode.UnknownCoreWebMethodException, ex.Message)
        End Try
        Return StnMaster
    End Function

    ''' <summary>
    ''' Unlike the activation-key lookup, a hit replaces the object with one from the parameterless
    ''' constructor. A miss builds a fresh StationDoesNotExist object. An exception is only logged,
    ''' so the caller receives the initial UnknownError object without the exception message.
    ''' </summary>
    Private Shared Function GetStationMasterByAuthToken(ByVal SqlConn As SqlConnection, ByVal AuthToken As String) As StationMaster
        Dim StnMaster As StationMaster = New StationMaster(ErrorCode.UnknownError, "Unknown Error")
        Try
            Using SqlCmd As SqlCommand = SqlConn.CreateCommand()
                SqlCmd.CommandText = "SELECT [Name], [StationType], [Description], [CreationDate], [ActivationKey], [IPAddress], [AuthToken], [AuthTimestamp], [LicenseKey]  FROM StationMaster WHERE [AuthToken] = @AuthToken"
                SqlCmd.Parameters.AddWithValue("@AuthToken", AuthToken)
                Using SqlRdr As SqlDataReader = SqlCmd.ExecuteReader()
                    If SqlRdr.Read Then
                        StnMaster = New StationMaster()
                        StnMaster.Name = SqlConnectionManager.GetStringValue(SqlRdr("Name"), Nothing, False)
                        StnMaster.StationType = SqlConnectionManager.GetStringValue(SqlRdr("StationType"), Nothing, False)
                        StnMaster.Description = SqlConnectionManager.GetStringValue(SqlRdr("Description"), Nothing, False)
                        StnMaster.CreationDate = SqlConnectionManager.GetDateValue(SqlRdr("CreationDate"), Nothing)
                        StnMaster.ActivationKey = SqlConnectionManager.GetStringValue(SqlRdr("ActivationKey"), Nothing, False)
                        StnMaster.IPAddress = SqlConnectionManager.GetStringValue(SqlRdr("IPAddress"), Nothing, False)
                        StnMaster.AuthToken = SqlConnectionManager.GetStringValue(SqlRdr("AuthToken"), Nothing, False)
                        StnMaster.AuthTimestamp = SqlConnectionManager.GetDateValue(SqlRdr("AuthTimestamp"), Nothing)
                        StnMaster.LicenseKey = SqlConnectionManager.GetStringValue(SqlRdr("LicenseKey"), Nothing, False)
                    Else
                        ' A cleared token is stored as NULL, so after ClearAuthToken the old token
                        ' lands here with StationDoesNotExist.
                        StnMaster = New StationMaster(ErrorCode.StationDoesNotExist, "AuthToken Does not Exist")
                    End If
                End Using
            End Using
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception Caught in RenroVoCoreService.GetStationMasterByAuthToken: {0}", ex)
        End Try
        Return StnMaster
    End Function


    ''' <summary>
    ''' Changes the passed object before touching the database. Its AuthToken is Nothing and
    ''' AuthTimestamp is now even when the update fails. Returns True only when exactly one row
    ''' matches Name, so an unknown name or a duplicated name both give False. SqlConn must already
    ''' be open.
    ''' </summary>
    Private Shared Function ClearAuthToken(ByVal SqlConn As SqlConnection, ByRef StnMaster As StationMaster) As Boolean
        Dim Ret As Boolean = False
        StnMaster.AuthToken = Nothing
        ' The clear time is kept as the new timestamp, and the same value is written to the row.
        ' ClearAllAuthTokens writes NULL instead.
        StnMaster.AuthTimestamp = Date.Now
        Try
            Using SqlCmd As SqlCommand = SqlConn.CreateCommand()
                SqlCmd.CommandText = "UPDATE StationMaster SET AuthToken = NULL, AuthTimestamp = @AuthTimestamp WHERE Name=@Name"
                SqlCmd.Parameters.AddWithValue("@AuthTimestamp", StnMaster.AuthTimestamp)
                SqlCmd.Parameters.AddWithValue("@Name", StnMaster.Name)
                ' ExecuteNonQuery returns the affected row count; comparing with 1 turns it into
                ' the Boolean result.
                Ret = (SqlCmd.ExecuteNonQuery = 1)
            End Using
        Catch ex As Exception
            Ret = False
            AppLogger.LogMsg(LogLevel.Error, "RenroVoCoreService.ClearAuthToken - Exception: {0} - {1}", StnMaster.ToString(), ex.Message)
        End Try
        Return Ret
    End Function


    ''' <summary>
    ''' Writes IPAddress, AuthToken and AuthTimestamp for the row matched by Name. It returns True
    ''' only when exactly one row changes. There is no DBNull mapping here: a property that is
    ''' Nothing gives a parameter with no value, which SQL Server rejects, so the call logs an error
    ''' and returns False. Use ClearAuthToken to null a token.
    ''' </summary>
    Friend Shared Function UpdateAuthToken(ByVal SqlConn As SqlConnection, ByVal StnMaster As StationMaster) As Boolean
        Dim Ret As Boolean = False
        Try
            Using SqlCmd As SqlCommand = SqlConn.CreateCommand()
                SqlCmd.CommandText = "UPDATE StationMaster SET IPAddress = @IPAddress, AuthToken = @AuthToken, AuthTimestamp = @AuthTimestamp WHERE Name = @Name"
                SqlCmd.Parameters.AddWithValue("@IPAddress", StnMaster.IPAddress)
                SqlCmd.Parameters.AddWithValue("@AuthToken", StnMaster.AuthToken)
                SqlCmd.Parameters.AddWithValue("@AuthTimestamp", StnMaster.AuthTimestamp)
                SqlCmd.Parameters.AddWithValue("@Name", StnMaster.Name)
                Ret = (SqlCmd.ExecuteNonQuery = 1)
            End Using
            ' Logged whenever the statement runs without an exception, including when zero rows
            ' matched and Ret is False.
            AppLogger.LogMsg(LogLevel.Debug, "RenroVoCoreService.UpdateAuthToken")
        Catch ex As Exception
            Ret = False
            AppLogger.LogMsg(LogLevel.Error, "RenroVoCoreService.UpdateAuthToken - Exception: {0}", ex.Message)
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Works on the caller's command and adds all eight parameters to it. Calling this twice
    ''' with the same SqlCmd would add each name again, so its Parameters must be empty on
    ''' entry. Every listed column is overwritten from StnMaster, not only changed ones; a
    ''' property that is Nothing is written as NULL.
    ''' </summary>
    Friend Shared Function _StationMaster_Update(ByVal SqlCmd As SqlCommand, ByVal StnMaster As StationMaster, ByRef ErrMsg As String) As Boolean
        Dim retVal As Boolean = False
        Try
            ' The row is found by both Name and StationType. Neither column can be changed through
            ' this method, and a station whose type differs from StnMaster.StationType is not
            ' updated.
            SqlCmd.CommandText = "UPDATE [dbo].[StationMaster]    SET [Description] = @Description ,[ActivationKey] = @ActivationKey       ,[IPAddress] = @IPAddress ,[AuthToken] = @AuthToken ,[AuthTimestamp] = @AuthTimestamp ,[LicenseKey] = @LicenseKey  WHERE [Name] = @Name and [StationType] = @StationType"
            SqlCmd.Parameters.AddWithValue("@Description", If(CObj(StnMaster.Description), DBNull.Value))
            SqlCmd.Parameters.AddWithValue("@ActivationKey", If(CObj(StnMaster.ActivationKey), DBNull.Value))
            SqlCmd.Parameters.AddWithValue("@IPAddress", If(CObj(StnMaster.IPAddress), DBNull.Value))
            SqlCmd.Parameters.AddWithValue("@AuthToken", If(CObj(StnMaster.AuthToken), DBNull.Value))
            ' This parameter is passed directly, with no DBNull mapping as the string columns
            ' have.
            SqlCmd.Parameters.AddWithValue("@AuthTimestamp", StnMaster.AuthTimestamp)
            SqlCmd.Parameters.AddWithValue("@LicenseKey", If(CObj(StnMaster.LicenseKey), DBNull.Value))
            SqlCmd.Parameters.AddWithValue("@Name", StnMaster.Name)
            SqlCmd.Parameters.AddWithValue("@StationType", StnMaster.StationType)
            ' Opens the command's own connection if it is closed and leaves it open afterwards, so
            ' closing it stays with the owner of SqlCmd.
            If SqlCmd.Connection.State <> ConnectionState.Open Then
                SqlCmd.Connection.Open()
            End If
            ' True only for exactly one matched row. Zero matches, or several rows with the same
            ' Name and StationType, both give False without an exception.
            retVal = (SqlCmd.ExecuteNonQuery() = 1)
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._StationMaster_Update:  Result of SqlCmd:{0}", SqlCmd.CommandText)
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._StationMaster_Update:  Result of ExecuteNonQuery  result:{0}", retVal.ToString)
            AppLogger.LogMsgUncond(LogLevel.Debug, " RenroVo.QuataRen.Core.RenroVoCoreService._StationMaster_Update:  Finished Update of StationMaster  result:{0}", retVal.ToString)
        Catch ex As Exception
            ' ErrMsg is set only on this exception path. A False result from a zero-row update
            ' leaves ErrMsg as the caller passed it.
            retVal = False
            ErrMsg = ex.Message
            AppLogger.LogMsg(LogLevel.Fatal, "Exception in RenroVo.QuataRen.Core.RenroVoCoreService._Asset_Update: Obs: {0} - Ex: {1}", StnMaster.Name, ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Builds a connection from GlobalFunctions.GetRenroVoSqlConnectionString and delegates to the
    ''' two-argument overload. If the open fails, the overload is never called, the method returns
    ''' False and StnMaster is not changed. Exceptions from the connection itself are caught here as
    ''' well.
    ''' </summary>
    Friend Shared Function ClearAuthToken(StnMaster As StationMaster) As Boolean
        Dim Ret As Boolean = False
        Try
            Using SqlConn As New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
                If OpenConnection(SqlConn, "") Then
                    ' The overload takes its argument ByRef and sets AuthToken and AuthTimestamp
                    ' on it before it issues the update.
                    Ret = ClearAuthToken(SqlConn, StnMaster)
                End If
                ' The explicit close runs before Using disposes the connection; disposal alone
                ' would also release it.
                If SqlConn.State = ConnectionState.Open Then
                    SqlConn.Close()
                End If
            End Using
        Catch ex As Exception
            Ret = False
            AppLogger.LogMsg(LogLevel.Error, "RenroVoCoreService.ClearAuthToken - Exception: {0}", ex)
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Clears the token and the timestamp on every StationMaster row with no WHERE clause, using
    ''' its own connection. It returns True whenever the statement runs without an exception,
    ''' whatever the row count, including an empty table. It returns False only if the open fails or
    ''' something throws.
    ''' </summary>
    Friend Shared Function ClearAllAuthTokens() As Boolean
        Dim Ret As Boolean = False
        Try
            Using SqlConn As New SqlConnection(GlobalFunctions.GetRenroVoSqlConnectionString())
                If OpenConnection(SqlConn, "") Then
                    ' Unlike ClearAuthToken, AuthTimestamp is set to NULL here rather than to the
                    ' current time, so the rows keep no record of when they were cleared.
                    Using SqlCmd As SqlCommand = New SqlCommand("UPDATE StationMaster SET AuthToken = NULL, AuthTimestamp = NULL", SqlConn)
                        SqlCmd.ExecuteNonQuery()
                        Ret = True
                    End Using
                End If
                If SqlConn.State = ConnectionState.Open Then
                    SqlConn.Close()
                End If
            End Using
        Catch ex As Exception
            ' Failures here are logged at Fatal level, while the single-station clear logs at
            ' Error.
            AppLogger.LogMsg(LogLevel.Fatal, "RenroVoCoreService.ClearAllAuthTokens - Exception: {0}", ex)
            Ret = False
        End Try
        Return Ret
    End Function

#End Region ' Private (and Friend) Shared Methods   Database Access

End Class
