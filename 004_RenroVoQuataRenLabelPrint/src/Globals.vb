' Shared helpers for the per-machine data folder built from the assembly's company and product
' names, for sanitising file names, and for building a SQL Server connection string.
Imports RenleTro
Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports RenleTro.SQL
Imports RenleTro.Logger

Module Globals

    Public Function GetCommonAppDataPath() As String

        ' Static keeps the computed path across calls, so the folder lookup and combining happen
        ' only on the first call.
        Static ret As String = Nothing

        If ret Is Nothing Then
            ret = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ' Company and product names are cleaned because either could contain characters that
            ' are invalid in a path segment.
            ret = Path.Combine(ret, CleanFileName(My.Application.Info.CompanyName))
            ret = Path.Combine(ret, CleanFileName(My.Application.Info.ProductName))
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Removes each invalid file-name character in turn. For example, "a&lt;b" becomes "ab". A
    ''' Nothing argument fails on the first Replace call.
    ''' </summary>
    Public Function CleanFileName(fileName As String) As String

        Return Path.GetInvalidFileNameChars.Aggregate(fileName,
                                                      Function(current, c) current.Replace(c.ToString(), String.Empty))

    End Function

    ''' <summary>
    ''' Replaces each invalid character with ReplacementChar instead of removing it. For example,
    ''' "a&lt;b" with "_" becomes "a_b".
    ''' </summary>
    Public Function CleanFileName(fileName As String, ReplacementChar As Char) As String

        Return Path.GetInvalidFileNameChars.Aggregate(fileName,
                                                      Function(current, c) current.Replace(c.ToString(), ReplacementChar))

    End Function

    ''' <summary>
    ''' Sets a five-second connect timeout. When IntegratedSecurity is True, User and Password are
    ''' ignored.
    ''' </summary>
    Private Function GetSqlConnectionString(DataSource As String, InitialCatalog As String,
                                            IntegratedSecurity As Boolean, User As String, Password As String) As String

        Dim sqlConnection As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()

        sqlConnection.ApplicationName = My.Application.Info.ProductName
        sqlConnection.ConnectTimeout = 5
        sqlConnection.DataSource = DataSource
        sqlConnection.InitialCatalog = InitialCatalog

        If IntegratedSecurity Then
            sqlConnection.IntegratedSecurity = True
        Else
            sqlConnection.IntegratedSecurity = False
            sqlConnection.UserID = User
            sqlConnection.Password = Password
        End If

        Return sqlConnection.ConnectionString

    End Function

End Module
